/*
 * Packs and unpacks 32-bit unsigned integers in byte arrays in little- and big-endian order, XORs
 * one byte range into another in place, and compares two byte ranges. All methods are static and
 * index straight into the caller's arrays, so a bad offset or length shows up as an
 * IndexOutOfRangeException from the array access.
 */
namespace ByteConversion {
    internal class BinaryHelper {
	internal static uint ReadUInt32LittleEndian(byte[] arrBytes, int index) {
	    // index + 4 - 3 is index + 1, and so on, so the lowest-addressed byte is least
	    // significant: bytes 01 02 03 04 read as 0x04030201.
	    uint returnValue = ((uint) arrBytes[index] |
	                           ((uint) arrBytes[index + 4 - 3] << 8) |
	                           ((uint) arrBytes[index + 4 - 2] << 16) |
	                           ((uint) arrBytes[index + 4 - 1] << 24));

	    return returnValue;
	}

	internal static void WriteUInt32LittleEndian(uint nValToConvert, byte[] arrBytes, int index) {
	    arrBytes[index] = (byte) (nValToConvert & 0xFF);
	    arrBytes[index + 1] = (byte) ((nValToConvert >> 8) & 0xFF);
	    arrBytes[index + 2] = (byte) ((nValToConvert >> 16) & 0xFF);
	    arrBytes[index + 3] = (byte) ((nValToConvert >> 24) & 0xFF);
	}

	internal static uint ReadUInt32BigEndian(byte[] arrBytes, int index) {
	    // The first byte is most significant: bytes 01 02 03 04 read as 0x01020304.
	    uint returnValue = ((uint) arrBytes[index] << 24) | ((uint) arrBytes[index + 1] << 16)
			       | ((uint) arrBytes[index + 2] << 8) | ((uint) arrBytes[index + 3]);
	    return returnValue;
	}

	internal static void WriteUInt32BigEndian(uint nValToConvert, byte[] arrBytes, int index) {
	    arrBytes[index] = (byte) ((nValToConvert >> 24) & 0xFF);
	    arrBytes[index + 1] = (byte) ((nValToConvert >> 16) & 0xFF);
	    arrBytes[index + 2] = (byte) ((nValToConvert >> 8) & 0xFF);

	    arrBytes[index + 3] = (byte) ((nValToConvert) & 0xFF);
	}

	internal static void XorBlock(byte[] source, int sourceOffset, int length, byte[] dest, int destOffset) {
	    // Counts length down to zero, so a zero or negative length leaves dest untouched.
	    for (; length > 0; --length) {
		dest[destOffset++] ^= source[sourceOffset++];
	    }
	}
	
    public static int CompareBytes(byte[] s1, int off1, byte[] s2, int off2, int len2) {
        // Compares len2 bytes as unsigned values (0x80 sorts above 0x7F) and returns on the first
        // difference; equal ranges or len2 <= 0 give 0.
        for (int i = 0; i < len2; i++) {
            byte b1 = s1[off1 + i];
            byte b2 = s2[off2 + i];
            if (b1 < b2) return - 1;
            if (b1 > b2) return 1;
        }

        return 0;
    }
    }
}
