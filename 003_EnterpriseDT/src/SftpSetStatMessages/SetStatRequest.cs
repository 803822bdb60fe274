/*
 * Represents an SFTP SSH_FXP_FSETSTAT request, which applies a FileAttributes block to the open
 * file named by a handle. The same class builds the request for sending and parses it from an
 * SSHDataReader. The handle is kept as raw bytes in both directions.
 */
using System;

using EnterpriseDT.Net.Ftp.Ssh;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using SftpAttributes;
using XArgswtet2noi2X1NJV;

namespace SftpSetStatMessages
{

	class SetStatRequest : SFTPMessage
	{
		public SetStatRequest(int reqid, byte[] handle, FileAttributes attrs) : base(SSH_FXP_FSETSTAT)
		{
			InitializationGuard.IU9LmnfiOo1DT();
			SetRequestId(reqid);
			fileHandle = handle;
			fileAttributes = attrs;
		}
				
		internal SetStatRequest(SSHDataReader r, int l) : base(SSH_FXP_FSETSTAT, l)
		{
			InitializationGuard.IU9LmnfiOo1DT();		
			SetRequestId(r.ReadInt32());
			// The handle is opaque binary, so it is stored as bytes and no Encoding is applied.
			fileHandle = r.ReadString();	
			// The attributes follow the handle in the stream and are read by FileAttributes from
			// the same reader.
			fileAttributes = new FileAttributes(r);						
		}

		internal override byte[] Serialize()
		{
			SftpPacketWriting.PacketWriter writer = new SftpPacketWriting.PacketWriter();			
			byte[] attributeBytes = fileAttributes.ToByteArray();
			// 9 covers the type byte, the request id and the handle's length prefix; a 4-byte
			// handle with 12 attribute bytes gives 25.
			writer.WriteInt32(9 + fileHandle.Length + attributeBytes.Length);
			writer.Write(MessageType());
			writer.WriteInt32(RequestId());			
			writer.WriteAsString(fileHandle);		
			writer.WriteBytes(attributeBytes);	
			return writer.ToByteArray();			
		}

		internal override string Name
		{
			get 
			{
				return "SSH_FXP_FSETSTAT";
			}
		}

		public override string ToString() 
		{
			System.Text.StringBuilder s = new System.Text.StringBuilder(base.ToString());
			// The handle is formatted as bytes because it may not be printable text.
			s.Append(Environment.NewLine).Append("handle=").Append(ByteFormatting.BytesFormatter.Format(fileHandle));
			s.Append(Environment.NewLine).Append("attributes=").Append(fileAttributes.ToString());
			return(s.ToString());
		}
		
		internal byte[] GetHandle()
		{
			return fileHandle;
		}

		internal FileAttributes GetAttributes()
		{
			return fileAttributes;
		}

		byte[] fileHandle;
		FileAttributes fileAttributes;
	}
}
