/*
 * Holds what the SOCKS protocol versions share: the bound address and port from the last parsed
 * reply, plus static helpers for byte encoding, hex logging and IPv4 text. Subclasses implement
 * the request and response methods and write the bound fields.
 */
using EnterpriseDT.Util.Socks;
using EnterpriseDT.Util.Debug;
using System.Net;
using EnterpriseDT.Net;
using System.Text;
using System.Text.RegularExpressions;

namespace SocksCommon
{
	internal abstract class SocksProtocolBase
	{
		protected string boundAddress;
		protected int boundPort;
        

        internal abstract void SendRequest(SocksCommand command, BaseSocket socket, IPAddress address, int port);

        internal abstract void SendRequest(SocksCommand command, BaseSocket socket, string address, int port);

        internal abstract void ReadResponse(BaseSocket socket);

		protected SocksProtocolBase()
		{
			// Null and -1 mean no reply has been read yet.
			this.boundAddress = null;
			this.boundPort = -1;
		}

		internal string GetBoundAddress()
		{
			return this.boundAddress;
		}

		internal int GetBoundPort()
		{
			return this.boundPort;
		}
		
		/// <summary>
		/// Keeps only the low 8 bits of each char, giving exactly one byte per character.
		/// </summary>
		internal static byte[] GetAsciiBytes(string str)
		{
			byte[] rawBytes = new byte[str.Length];
			for (int i = 0; i < str.Length; ++i)
			{
				rawBytes[i] = (byte)str[i];
			}
			return rawBytes;
		}

		/// <summary>
		/// Together with LowByte, splits the low 16 bits of a port high byte first, so 8080 gives
		/// 0x1F and 0x90.
		/// </summary>
		internal static byte HighByte(int port)
		{
			return (byte)((port & 0xff00) >> 8);
		}
		
		internal static byte LowByte(int port)
		{
			return (byte)(port & 0x00ff);
		}

		// we don't work with integers larger than 2^16
		internal static int MakeWord(byte b1, byte b2)
		{
			// Reverses HighByte and LowByte: 0x1F and 0x90 give 8080.
			return (int)(b1 << 8 | b2);
		}

		/// <summary>
		/// Logs rows of up to eight two-digit hex bytes; the loop runs to rows inclusive, so a
		/// final partial row, such as the last 2 of 10 bytes, is still printed.
		/// </summary>
		internal static void LogBytes(Logger logger, string tab, byte[] buf)
		{
			if ( logger.DebugEnabled )
			{
				const int ROWWIDTH = 8;
				const string HEX = "X";

				int rows = buf.Length / ROWWIDTH;

				for (int r = 0; r <= rows; ++r)
				{
					var sb = new StringBuilder();
					for ( int c = r * ROWWIDTH; c < (r + 1) * ROWWIDTH && c < buf.Length; ++c )
					{
						if ( c > r * ROWWIDTH )
						{
							sb.Append(' ');
						}
						string hex = buf[c].ToString(HEX);
						sb.Append( ( hex.Length == 1 ? "0" : "" ) + hex );
					}
					logger.Debug(tab + sb.ToString());
				}                                               
			}
		}

        internal static bool IsIPv4Literal(string address)
        {
            // Matches four dot-separated groups of one to three digits.
            return Regex.IsMatch(address, @"[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}");
        }

		internal static string FormatIPv4( byte[] address )
		{
			return FormatIPv4At(address, 0);
		}

		/// <summary>
		/// Reads four bytes starting at idx, so the array must hold at least idx + 4 bytes.
		/// </summary>
		internal static string FormatIPv4At( byte[] address, int idx )
		{
			return string.Format( "{0}.{1}.{2}.{3}", address[idx], address[idx+1], address[idx+2], address[idx+3] );
		}
	}
}
