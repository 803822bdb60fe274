/*
 * Holds an SFTP read request: a file handle, a byte offset and a count of bytes to read. One
 * constructor builds it for sending. The other fills it from an SSHDataReader in wire order
 * (request id, handle, offset, count), and Serialize writes the fields back in the same order
 * behind a length prefix.
 */
using System.Text;
using System;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Net.Ftp.Ssh;
using SftpPacketWriting;
using ByteFormatting;
namespace SftpReadMessages
{
	internal class SftpReadRequest : SFTPMessage 
	{
		byte[] _handle;
		long _offset;
		int _len;

		internal override String Name 
		{
			get { return "SSH_FXP_READ"; }
		}
      
		internal byte[] GetHandle() 
		{
			return _handle;
		}

		internal long GetOffset() 
		{
			return _offset;
		}

		/// <summary>
		/// Length reports the requested byte count, not the size of the packet.
		/// </summary>
		internal override int Length
		{
			get 
			{
				return _len;
			}
		}

		public SftpReadRequest(int id, byte[] handle, long offset, int length) : base(5) 
		{
			ReqID = id;
			_handle = handle;
			_offset = offset;
			_len = length;
		} 
  
		internal SftpReadRequest(SSHDataReader d, int len) : base(5, len) 
		{
			ReqID = d.ReadInt32();
			_handle = d.ReadString();
			_offset = d.ReadInt64();
			_len = d.ReadInt32();
		}	
  
		internal override byte[] Serialize() 
		{
			using (PacketWriter o = new PacketWriter())
			{
				// The prefix counts everything after itself: one type byte, four for the id, four
				// for the handle's length, the handle, eight for the offset and four for the
				// count. A 4-byte handle gives 25.
				o.WriteInt32(9 + _handle.Length + 8 + 4);
				o.Write(MessageType());
				o.WriteInt32(ReqID);
				o.WriteAsString(_handle);
				o.WriteInt64(_offset);
				o.WriteInt32(_len);
				return o.ToByteArray();
			}
		}

		public override String ToString() 
		{
			StringBuilder buf = new StringBuilder(base.ToString());
			buf.Append(Environment.NewLine).Append("handle=").Append(BytesFormatter.Format(_handle));
			buf.Append(",offset=").Append(_offset).Append(",len=").Append(_len);
			return buf.ToString();
		}
	}
}
