/*
 * Serializes a request packet made of a name from SFLaPkVsmsC and a UTF-8 argument string, and
 * gives a text form of it.
 */
using System;
using System.Text;
using PacketWriters;
using SshPacketModel;
namespace SshExec
{
	internal class ExecRequest : SshPacket
	{
		internal static string RequestName = "admin";

		private string arguments;

		internal string Arguments()
		{
			return arguments;
		}

		internal override byte[] Encode()
		{
			PacketWriter writer = new PacketWriter();
			byte[] name = System.Text.Encoding.UTF8.GetBytes(SFLaPkVsmsC());
			byte[] args = System.Text.Encoding.UTF8.GetBytes(arguments);
			// 9 counts the type, request id and the name's length prefix, then 4 for the args
			// prefix; empty args still add that 4.
			writer.WriteInt32(9 + name.Length + 4 + args.Length);
			writer.WriteByte(MessageType());
			writer.WriteInt32(RequestId());
			writer.WriteAsString(name);
			writer.WriteAsString(args);
			return writer.GetBytes();
		}

		public override string ToString()
		{
			StringBuilder sb = new StringBuilder(base.ToString());
			sb.Append(Environment.NewLine).Append("args=").Append(arguments);
			return (sb.ToString());
		}
	}
}
