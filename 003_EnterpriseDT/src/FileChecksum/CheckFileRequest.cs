/*
 * Serializes a request packet holding a name from SFLaPkVsmsC, an argument string, a 64-bit offset
 * and a 32-bit length, and also formats it as text.
 */
using System;
using System.Text;
using PacketWriters;
using SshPacketModel;
namespace FileChecksum
{
	internal class CheckFileRequest : SshPacket
	{
		internal static string Algorithm = "crc";
		
		private string arguments;
		private long offset;
		private int length;

		internal string Arguments()
		{
			return arguments;
		}

		internal long Offset()
		{
			return offset;
		}

		internal override int Length
		{
			get
			{
				return length;
			}
		}

		internal override byte[] Encode()
		{
			PacketWriter writer = new PacketWriter();
			byte[] name = System.Text.Encoding.UTF8.GetBytes(SFLaPkVsmsC());
			byte[] args = System.Text.Encoding.UTF8.GetBytes(Arguments());
			// The leading length excludes itself: 9 is the type byte, request id and name prefix,
			// then come the args prefix, offset and length; a 3-byte name and 5-byte args give 33.
			writer.WriteInt32(9 + name.Length + 4 + args.Length + 8 + 4);
			writer.WriteByte(MessageType());
			writer.WriteInt32(RequestId());
			writer.WriteAsString(name);
			writer.WriteAsString(args);
			writer.WriteInt64(offset);
			writer.WriteInt32(length);
			return writer.GetBytes();
		}

		public override string ToString()
		{
			StringBuilder sb = new StringBuilder(base.ToString());
			sb.Append(Environment.NewLine).Append("args=").Append(Arguments());
			sb.Append(",offset=").Append(offset).Append(",len=").Append(length);
			return (sb.ToString());
		}
	}
}
