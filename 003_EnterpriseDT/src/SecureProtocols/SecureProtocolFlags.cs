/*
 * Defines combinable bit flags for secure protocol versions, along with masks that combine several
 * bits.
 */
using System;

namespace SecureProtocols
{
	[Flags]
	internal enum SecureProtocolFlags
	{
		None =              0,
		Ssl2 =              1,
		Ssl3 =              2,
		Tls10 =             4,
		Tls11 =             8,
		Tls12 =             16,
		Tls13 =             32,
		Ssl2Legacy =        64,
		Tls13Draft =        128,
		Unknown =           256,
		/// <summary>
		/// Sum of Reserved, Unknown, Tls13Draft, Tls13, Tls10 and Ssl3 (1048576+256+128+32+4+2), so
		/// the Ssl2, Tls11, Tls12 and Ssl2Legacy bits are clear.
		/// </summary>
		AllSecureVersions = 1048998,
		Reserved =          1048576,
		/// <summary>
		/// Equals int.MaxValue, so every non-sign bit is set and it contains each other member.
		/// </summary>
		AllProtocols =      2147483647
	}

}
