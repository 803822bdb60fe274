/*
 * Serializes a request message that carries two UTF-8 strings: the one returned by NOUIDJ80bTu()
 * and the stored arguments. DefaultUser is a shared static set once by the static constructor.
 */
using System;
using XArgswtet2noi2X1NJV;

namespace SshExecRequests
{
    internal class ExecRequest : BinaryMessages.BinaryMessage
    {
        internal static string DefaultUser;
        string arguments;

        internal string GetArguments()
        {
            return arguments;
        }

        internal override byte[] Serialize()
        {
            SftpPacketWriting.PacketWriter writer = new SftpPacketWriting.PacketWriter();
            byte[] array = System.Text.Encoding.UTF8.GetBytes(NOUIDJ80bTu());
            byte[] array2 = System.Text.Encoding.UTF8.GetBytes(arguments);
            // The length counts the type byte, the request id and two length-prefixed strings. 9
            // includes the first prefix and the extra 4 is the second, so strings of 5 and 10
            // bytes give 28.
            writer.WriteInt32(9 + array.Length + 4 + array2.Length);
            writer.Write(MessageType());
            writer.WriteInt32(RequestId());
            writer.WriteAsString(array);
            writer.WriteAsString(array2);
            return writer.ToByteArray();
        }

        public override string ToString()
        {
            System.Text.StringBuilder stringBuilder = new System.Text.StringBuilder(base.ToString());
            stringBuilder.Append(Environment.NewLine).Append("args=").Append(arguments);
            return stringBuilder.ToString();
        }

        static ExecRequest()
        {
            InitializationGuard.IU9LmnfiOo1DT();
            // The field is static and assignable, so any later change applies to all instances.
            DefaultUser = "admin";
        }
    }
}
