/*
 * Names socket option values, each a single bit of the underlying int.
 */
namespace SocketFlags
{
	internal enum SocketOptionFlags
	{
		None            = 0,
		Option268435456 = 268435456,
		Option536870912 = 536870912,
		Option1073741824 = 1073741824,

		Option1         = 1,
		/// <summary>
		/// Bit 31 is the sign bit of int, so it is written as int.MinValue.
		/// </summary>
		OptionSignBit   = -2147483648,
		Option4         = 4,


		Option64        = 64,
		Option128       = 128,
		Option256       = 256
	}
}
