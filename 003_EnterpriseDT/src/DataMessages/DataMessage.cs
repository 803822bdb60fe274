/*
 * Carries a block of file bytes tagged with a request id as message type 103, built either from a
 * caller's buffer and length or parsed from a reader. ToBytes lays out the packet by hand in one
 * preallocated array: length, type byte, request id, then the data with its own 4-byte length
 * prefix.
 */
namespace DataMessages;
using System;
using System.Text;

using EnterpriseDT.Net.Ssh.Tallelio.SSHC;

internal class DataMessage : global::EnterpriseDT.Net.Ftp.Ssh.SFTPMessage
{
       /// <summary>
       /// 13 bytes come ahead of the data: 4 for packet length, 1 for type, 4 for request id and 4
       /// for the data length prefix.
       /// </summary>
       private const int HeaderLength = 13;

       private byte[] data;

       private int dataLength;

       internal override string Name
       {
               get
               {
                       return "SSH_FXP_DATA";
               }
       }

       internal byte[] GetData()
       {
               return data;
       }

       internal int GetDataLength()
       {
               return dataLength;
       }

       /// <summary>
       /// Only the first length bytes of buffer are serialized. The array reference is kept rather
       /// than copied, so the caller must not change it before ToBytes.
       /// </summary>
       public DataMessage(int requestId, byte[] buffer, int length)
               : base(103)
       {
               SetRequestId(requestId);
               data = buffer;
               dataLength = length;
       }

       public DataMessage(SSHDataReader reader, int length)
               : base(103, length)
       {
               SetRequestId(reader.ReadInt32());
               data = reader.ReadString();
               // A parsed message always sends its whole decoded block, so the two lengths match.
               dataLength = data.Length;
       }

       internal override byte[] ToBytes()
       {
               byte[] packet = new byte[HeaderLength + dataLength];
               int offset = 0;
               // Packet length leaves out its own 4 bytes: for 100 data bytes it is 1 + 4 + 4 +
               // 100 = 109, inside a 113-byte array.
               int packetLength = 9 + dataLength;
               ByteOrdering.ByteOrder.WriteInt32(packet, offset, packetLength);
               offset += 4;
               packet[offset++] = MessageType();
               ByteOrdering.ByteOrder.WriteInt32(packet, offset, GetRequestId());
               offset += 4;
               ByteOrdering.ByteOrder.WriteInt32(packet, offset, dataLength);
               offset += 4;
               global::System.Buffer.BlockCopy(data, 0, packet, offset, dataLength);
               return packet;
       }

       public override string ToString()
       {
               StringBuilder stringBuilder = new StringBuilder(base.ToString());
               stringBuilder.Append(global::System.Environment.NewLine).Append("datalen=").Append(dataLength);
               return stringBuilder.ToString();
       }
}
