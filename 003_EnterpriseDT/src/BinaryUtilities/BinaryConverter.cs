/*
 * Static byte helpers that pack and unpack 32-bit unsigned integers in little- or big-endian order
 * at a given buffer offset, XOR one byte range into another in place, and compare two ranges byte
 * by byte. No offset or count is checked beyond the array's own indexing.
 */
namespace BinaryUtilities
{
	internal class BinaryConverter
	{
		internal static uint ReadUInt32LittleEndian(byte[] buffer,int offset){
			// Example: bytes 0x01 0x02 0x03 0x04 read back as 0x04030201.
			return (uint) ((buffer[offset]|(buffer[offset+1]<<8))|(buffer[offset+2]<<16)|(buffer[offset+3]<<24));
		}
		internal static void WriteUInt32LittleEndian(uint value, byte[] buffer, int offset){
			buffer[offset] = (byte) (value & 0xff);
			buffer[offset+1] =  (byte) ((value >> 8) & 0xff);
			buffer[offset+2] = (byte) ((value >> 16) & 0xff);
			buffer[offset+3] = (byte) ((value >> 24) & 0xff);
		}
		internal static uint ReadUInt32BigEndian(byte[] buffer,int offset){
			// The same four bytes read here give 0x01020304.
			return (uint) ((((buffer[offset]<<24)|(buffer[offset+1]<<16)|(buffer[offset+2]<<8))|buffer[offset+3]) );
		}
		internal static void WriteUInt32BigEndian(uint value, byte[] buffer, int offset){
			buffer[offset] = (byte) ((value >> 24) & 0xff);
			buffer[offset+1] =  (byte) ((value >> 16) & 0xff);
			buffer[offset+2] = (byte) ((value >> 8) & 0xff);
			buffer[offset+3] = (byte) (value & 0xff);
		}
		internal static void XorBlock(byte[] source, int sourceOffset, int count, byte[] target, int targetOffset){
			for(;count>0;count--)
				target[targetOffset++] ^= source[sourceOffset++] ;
		}
		/// <summary>
		/// Returns -1 or 1 at the first differing byte, comparing bytes as unsigned values; a count
		/// of 0 returns 0.
		/// </summary>
		public static int CompareBytes(byte[] first, int firstOffset, byte[] second, int secondOffset, int count){
			for(int i = 0;i<count;i++)
			{
				byte b1 = first[firstOffset+i],b2=second[secondOffset+i];
				if( b1 < b2 )
					return -1;
				else if( b1 > b2 )
					return 1 ;
			}
			return 0 ;
		}
	}
}
