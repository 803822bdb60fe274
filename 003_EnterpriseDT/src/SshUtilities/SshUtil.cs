namespace SshUtilities {
    using System;
    using System.Net.Sockets;
    using System.IO;
    using System.Reflection;
    using System.Security.Cryptography;
    using EnterpriseDT.Util.Debug;
    using SshExceptions;

    /// <summary>
    /// Utility methods
    /// </summary>
    class SshUtil {
        private static Logger log;

        static SshUtil() {
            log = Logger.GetLogger("SSHUtil");
        }

        public SshUtil() {
        }

        /// <summary>
        /// Return a string containing the version header (identification string)
        /// used for identifying the client.
        /// </summary>
        /// <returns>string with version header, without trailing
        /// carriage return and newline characters
        /// </returns>
        public static String GetClientVersion() {
            Version ver = Assembly.GetAssembly(typeof(SshUtil)).GetName().Version;
            string v = String.Format(
                "SSH-2.0-zalvoTro/PRO-{0}",
                ver);
            return v;
        }

        /// <summary>
        /// Return a string containing the SSH version header (identification string).
        /// </summary>
        /// <returns>string with version header, without trailing
        /// carriage return and newline characters
        /// </returns>
        public static String GetCompatibleVersion() {
                Version ver = Assembly.GetAssembly(typeof(SshUtil)).GetName().Version;
            string v = String.Format(
                "SSH-2.0-OpenSSH-{0}.{1} {2}",
                ver.Major, ver.Minor, " CompleteFTP");
            return v;
        }

        /// <summary>
        /// Check compatibility with SSH2 protocol version
        /// </summary>
        public static void ValidateVersion(String version) {
            // split version
            int pos1 = version.IndexOf('-');
            
            // The text must contain two dashes, for example "SSH-2.0-x"; "SSH-2.0" alone is
            // rejected.
            if (pos1==-1) {
                throw new SshProtocolException(
                    "Format of SSH version is invalid");
            }

            int pos2 = version.IndexOf('-', pos1+1);
            
            if (pos2==-1) {
                throw new SshProtocolException(
                    "Format of SSH version is invalid");
            }

            // The dot is searched only between the first two dashes, so a dot in the software part
            // after them is ignored. For "SSH-2.0-x" the dashes are at 3 and 7 and the dot at 5.
            int dot = version.IndexOf('.', pos1, pos2-pos1);
            
            if (dot==-1) {
                throw new SshProtocolException(
                    "Format of SSH version is invalid");
            }

            string majorStr = version.Substring(pos1+1, dot-pos1-1);

            log.Debug("Major string = '"+majorStr+"'");

            // A non-numeric major or minor throws FormatException from Convert, not
            // SshProtocolException.
            int major = System.Convert.ToInt32(majorStr, 10);

            string minorStr = version.Substring(dot+1, pos2-dot-1);

            log.Debug("Minor string = '"+minorStr+"'");

            int minor = System.Convert.ToInt32(minorStr, 10);
                
            log.Debug("Version "+major+"."+minor);
                
            // Accepts 2.x and 1.99; 1.99 marks a peer that also speaks version 2. Every other
            // version throws.
            if ((major >= 3) || (major <= 0) || 
                ((major==1) && (minor!=99))) {
                throw new SshProtocolException(
                    "The protocol version is not compatible with SSH2");
            }

            log.Debug("Protocol compatible");
        }

        /// <summary>
        /// Return int value read from the stream
        /// </summary>
        /// <param name="input">the stream</param>
        /// <returns>the int value</returns>
        public static int ReadInt32(Stream input) {
            byte[] buf=new byte[4];
            ReadFully(input, buf, 0, buf.Length);
            return DecodeInt32(buf, 0);
        }

        /// <summary>
        /// Return int value constructed from the 
        /// four bytes starting from <i>offset</i>.
        /// Most significant byte is the first i.e.
        /// byte at <i>offset</i>, and so on. 
        /// </summary>
        /// <param name="data">the byte array</param>
        /// <param name="offset">the offset of the first byte</param>
        /// <returns>int value constructed from four bytes</returns>
        public static int DecodeInt32(byte[] data, int offset) {
            // Big-endian: bytes 00 00 01 02 give 258, and FF FF FF FF gives -1.
            int i = 0;
            i |= data[offset];
            i <<= 8;
            i |= data[offset+1];
            i <<= 8;
            i |= data[offset+2];
            i <<= 8;
            i |= data[offset+3];
            return i;
        }

        public static void PutInt32(byte[] data, int offset, int value) {
            // The cast to UInt32 makes the right shifts logical, so -1 writes FF FF FF FF.
            UInt32 intValue = (UInt32)value;

            // write MSB first - we are big-endian remember
            UInt32 part = (intValue & 0xff000000);
            part >>= 24;
            data[offset] = (byte)part;
            part = (intValue & 0xff0000);
            part >>= 16;
            data[offset+1] = (byte)part;
            part = (intValue & 0xff00);
            part >>= 8;
            data[offset+2] = (byte)part;
            part = (intValue & 0xff);
            data[offset+3] = (byte)part;
        }
    
        /// <summary>
        /// Write int to the stream
        /// </summary>
        /// <param name="output">the stream</param>
        /// <param name="value">the int value</param>
        public static void WriteInt32(Stream output, int value) {
            byte[] buf = new byte[4];
            PutInt32(buf, 0, value);
            output.Write(buf, 0, buf.Length);
        }

        /// <summary>
        /// Reads from the stream until the requested number
        /// of bytes have been read. Blocks until this has occurred
        /// (throws EndOfStreamException if the stream closes first).
        /// </summary>
        /// <param name="input">the stream</param>
        /// <param name="buf">the buffer to read in to</param>
        /// <param name="off">the offset</param>
        /// <param name="len">the number of bytes to read</param>
        public static void ReadFully(Stream input, byte[] buf, int off, int len) {
            // check that there is the right amount present
            do {
                // If the stream ends before len bytes have been read, EndOfStreamException is
                // thrown rather than returning a partly filled buffer.
                int charsRead = input.Read(buf, off, len);
                if (charsRead <= 0) {
                    if (len > 0)
                        throw new EndOfStreamException("Stream closed before all data was read");
                    break;
                }
                len -= charsRead;
                off += charsRead;
            } while (len > 0);
        }

        /// <summary>
        /// Test whether string item exists in the list
        /// </summary>
        /// <param name="list">the list of strings</param>
        /// <param name="item">the string to check for existence</param>
        /// <returns>true if it exists, false otherwise</returns>
        public static bool ContainsString(String [] list, String item) {
            // Uses string equality, so a null item matches a null entry; a null list throws.
            foreach (String entry in list) {
                if (entry == item)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Compare two byte arrays
        /// </summary>
        /// <param name="x">byte array</param>
        /// <param name="y">byte array</param>
        /// <returns>an integer > 0 if y > x, an integer < 0 if y < x
        /// and 0 if x == y</returns>
        public static int CompareBytes(byte[] x, byte[] y) {
            // Walks x.Length bytes, so y must be at least as long as x. The result is y minus x:
            // x={1,5}, y={1,3} gives -2.
            for (int i=0; i<x.Length; ++i) {
                if (x[i] != y[i])
                    return y[i] - x[i];
            }
            return 0;
        }

        /// <summary>
        /// Compare two byte arrays from the given offsets
        /// </summary>
        /// <param name="x">byte array</param>
        /// <param name="xOffset">offset into x</param>
        /// <param name="y">byte array</param>
        /// <param name="yOffset">offset into y</param>
        /// <param name="len">the number of bytes to compare</param>
        /// <returns>an integer > 0 if y > x, an integer < 0 if y < x
        /// and 0 if x == y</returns>
        public static int CompareBytesAt(byte[] x, int xOffset, byte[] y, int yOffset, int len) {
            // Both arrays must hold len bytes from their offsets; the sign is y minus x, as in
            // CompareBytes.
            for (int i=0; i<len; ++i) {
                if (x[xOffset+i] != y[yOffset+i])
                    return y[yOffset+i] - x[xOffset+i];
            }
            return 0;
        }
    }
}
