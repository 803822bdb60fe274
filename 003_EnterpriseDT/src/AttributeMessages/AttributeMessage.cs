/*
 * Stores a request id and a 32-bit attribute flag word as message type 201, and serializes them as
 * a fixed-size packet: length, type byte, request id, then the flags.
 */
namespace AttributeMessages;
using SftpPacketModel;
using PacketBuilders;
internal class AttributeMessage : SftpPacket
{
       private uint attributes;

       internal uint GetAttributes()
       {
               return attributes;
       }

       public AttributeMessage(int requestId, uint attributeFlags)
               : base(201)
       {
               SetRequestId(requestId);
               attributes = attributeFlags;
       }

       internal override byte[] ToBytes()
       {
               PacketBuilder builder = new PacketBuilder();
               // 9 is the type byte, the request id and the flags word (1 + 4 + 4); the length
               // field does not count itself.
               builder.WriteInt32(9);
               builder.WriteByte(MessageType());
               builder.WriteInt32(GetRequestId());
               builder.WriteUInt32(attributes);
               return builder.GetBytes();
       }
}
