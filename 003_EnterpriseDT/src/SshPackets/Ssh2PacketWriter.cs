/*
 * Serializes SSH2 packet fields over SshDataWriter: big integers as length-prefixed bytes or with
 * a bit-count prefix, and packet types as single bytes.
 */
using SshDataWriting;
using EnterpriseDT.Util;
using EnterpriseDT.Net.Ssh.Tallelio.SSHCV2;

namespace SshPackets 
{
    class Ssh2PacketWriter : SshDataWriter
    {
        public Ssh2PacketWriter() { }

        public Ssh2PacketWriter(int a) : base(a + 10) { }

		public override void Write(BigInteger n)
		{
			byte[] bytes = n.getBytes();
			int length = bytes.Length;
			// A set top bit gets an extra zero byte so the value reads as positive, e.g. bytes
			// {0x80} become length 2, then 0x00, 0x80.
			if ((bytes[0] & 0x80) != 0) 
			{
				WriteInt(++length);	
				WriteByte(0);		
			}
			else
			{
				WriteInt(length);		
			}
			WriteBytes(bytes);		
		}

		public void WriteBigIntegerWithBitCount(BigInteger n) 
		{
			WriteInt(n.bitCount());	
			WriteBytes(n.getBytes());	
		}

        public void WritePacketType(PacketType t) 
        {
            WriteByte((byte)t);
        }
    }
}
