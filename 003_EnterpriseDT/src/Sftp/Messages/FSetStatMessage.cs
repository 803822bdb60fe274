using System;
using System.Text;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using VLfNKctKKKaWQeyOjC7;
using qmopYF23MK5J8DFsHFY;
using EnterpriseDT.Net.Ftp.Ssh;

namespace Sftp.Messages 
{
	// a fstat message is used by the client for requests to the server to set the properties of an open file
	internal class FSetStatMessage : SFTPMessage
	{
		private byte[] handle;
		private SftpFileAttributes attributes;

		//SSH_FXP_FSETSTAT
		internal override string Name => "SSH_FXP_FSETSTAT";

		internal byte[] GetHandle() 
		{
			return handle;
		}

		internal SftpFileAttributes GetAttributes() 
		{
			return attributes;
		}
		
		// create a message with its ID
        public FSetStatMessage(int requestId, byte[] handle, SftpFileAttributes attributes) : base(10) 
		{
		    SetRequestId(requestId);
			this.handle = handle;
			this.attributes = attributes;
		}
		
		// message created as a result of parsing
		internal FSetStatMessage(SSHDataReader reader, int length) : base(10, length) 
		{			
			// The reads must follow the wire order: request ID first, then the handle string, then
			// the attributes that take the rest of the message.
			SetRequestId(reader.ReadInt32());
			handle = reader.ReadString();
			attributes = new SftpFileAttributes(reader);
		}
		
		internal override byte[] Encode() 
		{
			PacketWriter writer = new PacketWriter();
			var attr = attributes.ToByteArray();
			// The length prefix counts everything after itself: 9 bytes of fixed fields, then the
			// handle and the attributes. For example, a 4-byte handle and 20 bytes of attributes
			// give 33.
			writer.WriteInt32(9 + handle.Length + attr.Length);
			// Fields are written in a fixed wire order: type, request ID, handle, attributes.
			// Changing the order or the sizes means the 9 in the length prefix must change too.
			writer.WriteByte(
                MessageType());
			writer.WriteInt32(RequestId());
			writer.WriteAsString(handle);
			writer.WriteBytes(attr);
			return writer.ToByteArray();
		}

		public override string ToString() 
		{
			StringBuilder a = new StringBuilder(base.ToString());
            // The handle is shown through the byte formatter rather than appended raw, because it
            // is binary data.
            a.Append(Environment.NewLine).Append("handle=").Append(ByteFormatting.ByteFormatter.Dd6run6N5cO(handle));
			a.Append(Environment.NewLine).Append("attributes=").Append(attributes.ToString());
			return a.ToString();
		}
    }
}
