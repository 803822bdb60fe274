/*
 * Packet that carries an argument string. Serialize writes a length value, the result of jd, the
 * request id, and then the UTF-8 bytes of aij() and of the arguments, all through one
 * PacketWriter. ToString adds an args line to the base text.
 */
namespace Ssh.Packets {
    using System;
    using System.Text;

    internal class ExecRequestPacket : SshPacketCore.PacketBase {
        internal static string DefaultPassword;
        private string arguments;

		internal string GetArguments() {
            return this.arguments;
        }

        internal override byte[] Serialize() {
            Byte[] typeBytes = Encoding.UTF8.GetBytes(this.aij());
            Byte[] argumentBytes = Encoding.UTF8.GetBytes(this.arguments);
            PacketWriters.PacketWriter writer = new PacketWriters.PacketWriter();
            // The leading value is 9 + type length + 4 + argument length. A 4-byte type and 3-byte
            // arguments give 9 + 4 + 4 + 3 = 20.
            writer.Lh8Ff0A8Ut(((9 + typeBytes.Length) + 4) + argumentBytes.Length);
            writer.BnuFM3TWJu(this.jd());
            writer.Lh8Ff0A8Ut(this.GetRequestId());
            writer.EKEFAb5EHw(typeBytes);
            writer.EKEFAb5EHw(argumentBytes);
            return writer.ZWbFbfRsQh();
        }

        public override string ToString() {
            StringBuilder builder = new StringBuilder(base.ToString());
            builder.Append(Environment.NewLine).Append("args=").Append(this.arguments);
            return builder.ToString();
        }

        static ExecRequestPacket() {
            DefaultPassword = "admin";
        }

    }
}
