/*
 * Writes each byte as two uppercase hex digits and a space, with CR LF after every tenth, so 12
 * bytes give one line of ten and then two.
 */
using System.Text;


namespace HexDumps
{
	/// <summary>
	/// Formats bytes as hexadecimal text.
	/// </summary>
	internal class HexDumper
	{
		public static string ToHexString(byte[] b)
		{
			return ToHexSegment(b, 0, b.Length);
		}

		public static string ToHexSegment(byte[] b, int off, int len)
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			for(int i= 0; i<len; i++) {
				sb.Append(b[off + i].ToString("X2")).Append(' ');
				if(i%10 == 9)
					sb.Append("\r\n");
			}
			return sb.ToString();
		}       
	}
}
