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
			CuXXr2q5Fs0(requestId);
			SetIdentity(identity);
		}

		internal override byte[] ToBytes()
		{
			// Encoding is left to the identity object, so a null identity makes this throw
			// NullReferenceException.
			return GetIdentity().CbwXnoPsuwF(null, ydSXrUvTuWl(), RequestId());
		}
	}
}
