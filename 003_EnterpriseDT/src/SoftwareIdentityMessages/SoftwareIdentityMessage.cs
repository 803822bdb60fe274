/*
 * A wire message of type 201 that holds a request id and a SoftwareIdentity; the identity's own
 * method produces the bytes from the message type and the request id.
 */
using EnterpriseDT.Net.Ftp.Ssh;

namespace SoftwareIdentityMessages
{
	internal class SoftwareIdentityMessage : WireMessages.IWireMessage
	{
		private SoftwareIdentity identity;

		internal SoftwareIdentity GetIdentity()
		{
			return identity;
		}

		internal void SetIdentity(SoftwareIdentity value)
		{
			identity = value;
		}

		public SoftwareIdentityMessage(int requestId, SoftwareIdentity identity) : base(201)
		{
			SetRequestId(requestId);
			SetIdentity(identity);
		}

		internal override byte[] ToBytes()
		{
			return GetIdentity().CbwXnoPsuwF(null, GetMessageType(), RequestId());
		}
	}
}
