using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Net.Ssh;

using System.Collections;

namespace SshMacConversion
{
	internal class MacAlgorithmConverter
	{
        /// <summary>
		/// Returns the mac algorithm multi bit mask for the specified array
		/// of MACAlgorithms - this is an accumulation of the respective enumeration
		/// set. This method recognises HMAC-MD5 and HMAC-SHA1 only.
		/// @param algorithms the mac algorithms
		/// @return the mac algorithm enumeration multi bit mask.
		/// </summary>
		internal static SSHMACAlgorithm ToSshMacFlags(MACAlgorithm[] algorithms)
		{
			// Starts at zero, so an empty array, or one holding only other algorithms, gives no
			// flags.
			SSHMACAlgorithm flags = (SSHMACAlgorithm)0;
			for(int i = 0;i < algorithms.Length;i++)
			{
				// Any algorithm other than these two is ignored, and duplicates set the same bit.
				if(algorithms[i] == MACAlgorithm.HMACMD5)
					flags |= SSHMACAlgorithm.HMACMD5;
				if(algorithms[i] == MACAlgorithm.HMACSHA1)
					flags |= SSHMACAlgorithm.HMACSHA1;
			}
			return flags;
		}
		
		/// <summary>
		/// Returns the array of mac algorithms for the specified
		/// SSHMACAlgorithm bit mask enumeration. This array
		/// contains the equivalent set bits included in the
		/// bit mask. This method recognises HMAC-MD5 and HMAC-SHA1 only.
		/// @param algorithms the bit mask enumeration
		/// @return the mac algorithms array
		/// </summary>
		internal static MACAlgorithm[] ToMacAlgorithms(SSHMACAlgorithm algorithms)
		{
			ArrayList list = new ArrayList();
			// The result always lists MD5 before SHA1, whatever the order of the input.
			if((algorithms & SSHMACAlgorithm.HMACMD5) != 0)
				list.Add(MACAlgorithm.HMACMD5);
			if((algorithms & SSHMACAlgorithm.HMACSHA1) != 0)
				list.Add(MACAlgorithm.HMACSHA1);
            // Gives an empty array, not null, when neither bit is set.
            return (MACAlgorithm[]) list.ToArray(typeof(MACAlgorithm));
		}
	}
}
