namespace AttributeMessages;
using ottTh9RFkPA3oCEiAhT;
using MWmPCrKMe4L1C0D7WMG;
/// <summary>
/// Message of type 201 carrying a request id and a 32-bit attribute flags value.
/// </summary>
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
               IC9mTjKMXYt(requestId);
               attributes = attributeFlags;
       }

       internal override byte[] hOms2vMPWp9()
       {
               PacketBuilder builder = new PacketBuilder();
               // Length field of 9 counts 1 type byte, 4 request id bytes and 4 flag bytes,
               // excluding itself.
               builder.wqKmxoNY5GO(9);
               builder.raZmxPSFUDl(CDMmTRVwb46());
               builder.wqKmxoNY5GO(QoxmTxvuUyh());
               builder.St3mx4FkQMF(attributes);
               return builder.v7Xmxarwh4u();
       }
}
