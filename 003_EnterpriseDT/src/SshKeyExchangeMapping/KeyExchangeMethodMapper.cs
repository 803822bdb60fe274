/*
 * Converts, in both directions, between an array of SSHC KeyExchangeMethod values and a single
 * SSHKeyExchangeMethod flags value. Combining ORs in the matching flag for each array entry, so
 * order and duplicates are lost. Splitting tests each flag and lists the set ones in a fixed
 * order. The same eight methods are mapped each way, and entries or flags outside those eight are
 * dropped.
 */
using EnterpriseDT.Util.Debug;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Net.Ssh;

namespace SshKeyExchangeMapping
{
	/// <summary>
	/// Converts key exchange methods to their actuals.
	/// </summary>
	internal sealed class KeyExchangeMethodMapper
	{
		/// <summary>
		/// Starts from 0, meaning no methods, and ORs in one flag per recognised entry. An empty
		/// array returns 0, and {Group14Sha1, Group14Sha1} gives just the Group14Sha1 flag. A null
		/// array throws at types.Length.
		/// </summary>
		internal static SSHKeyExchangeMethod CombineKeyExchangeMethods(EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod[] types)
		{
			SSHKeyExchangeMethod val = 0;

			for (int i = 0; i < types.Length; i ++) {
				if (types[i] == EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod.DiffieHellmanGroupExchangeSha1) {
					val |= SSHKeyExchangeMethod.DiffieHellmanGroupExchangeSha1;
				}
				if (types[i] == EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod.DiffieHellmanGroupExchangeSha256) {
					val |= SSHKeyExchangeMethod.DiffieHellmanGroupExchangeSha256;
				}
				if (types[i] == EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod.DiffieHellmanGroup1Sha1) {
					val |= SSHKeyExchangeMethod.DiffieHellmanGroup1Sha1;
				}
				if (types[i] == EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod.DiffieHellmanGroup14Sha1) {
					val |= SSHKeyExchangeMethod.DiffieHellmanGroup14Sha1;
				}
				if (types[i] == EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod.DiffieHellmanGroup14Sha256) {
					val |= SSHKeyExchangeMethod.DiffieHellmanGroup14Sha256;
				}
				if (types[i] == EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod.ECDHsha2Nistp256) {
					val |= SSHKeyExchangeMethod.ECDHsha2Nistp256;
				}
				if (types[i] == EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod.ECDHsha2Nistp384) {
					val |= SSHKeyExchangeMethod.ECDHsha2Nistp384;
				}
				if (types[i] == EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod.ECDHsha2Nistp521) {
					val |= SSHKeyExchangeMethod.ECDHsha2Nistp521;
				}
			}

			return val;
		}

		/// <summary>
		/// Each set flag becomes one array entry, and the tests below fix the returned order:
		/// Group1 SHA-1 first and ECDH P-521 last, whatever the flags' numeric values are. A value
		/// of 0 yields an empty array.
		/// </summary>
		internal static EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod[] SplitKeyExchangeMethods(SSHKeyExchangeMethod types)
		{
			System.Collections.ArrayList al = new System.Collections.ArrayList();

			if ((types & SSHKeyExchangeMethod.DiffieHellmanGroup1Sha1) != 0) {
				al.Add(EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod.DiffieHellmanGroup1Sha1);
			}
			if ((types & SSHKeyExchangeMethod.DiffieHellmanGroup14Sha1) != 0) {
				al.Add(EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod.DiffieHellmanGroup14Sha1);
			}
			if ((types & SSHKeyExchangeMethod.DiffieHellmanGroupExchangeSha1) != 0) {
				al.Add(EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod.DiffieHellmanGroupExchangeSha1);
			}
			if ((types & SSHKeyExchangeMethod.DiffieHellmanGroupExchangeSha256) != 0) {
				al.Add(EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod.DiffieHellmanGroupExchangeSha256);
			}
			if ((types & SSHKeyExchangeMethod.DiffieHellmanGroup14Sha256) != 0) {
				al.Add(EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod.DiffieHellmanGroup14Sha256);
			}
			if ((types & SSHKeyExchangeMethod.ECDHsha2Nistp256) != 0) {
				al.Add(EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod.ECDHsha2Nistp256);
			}
			if ((types & SSHKeyExchangeMethod.ECDHsha2Nistp384) != 0) {
				al.Add(EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod.ECDHsha2Nistp384);
			}
			if ((types & SSHKeyExchangeMethod.ECDHsha2Nistp521) != 0) {
				al.Add(EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod.ECDHsha2Nistp521);
			}
		
			// ToArray with the element type builds a typed array rather than object[], which is
			// why this cast succeeds.
			return (EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod[]) al.ToArray(typeof(EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod));
		}
	}
}
