/*
 * Converts cipher choices between two forms: an array of single values from the Tallelio SSHC
 * namespace, and one SSHCipherAlgorithm flags value. ToSshCipher ORs in one flag per recognised
 * array entry, and ToCipherAlgorithms adds one array entry per set flag. A round trip keeps the
 * set of ciphers but not their original order or any duplicates.
 */
using EnterpriseDT.Net.Ssh;

namespace SshCipherInterop
{
	/// <summary>
	/// Internal class entirely hidden from public API.
	/// </summary>
	internal class SshCipherConverter
	{
		//-----------------------------
		// ADAPTER TO NEW SSH API ENUMS
		//-----------------------------
  internal static EnterpriseDT.Net.Ssh.SSHCipherAlgorithm
  ToSshCipher ( EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm[] oldAlgorithms
)
		{
			// Starts with no flags set, so an empty array returns zero, and entries that match
			// none of the eight tests add nothing.
			SSHCipherAlgorithm result = (SSHCipherAlgorithm)0;
			for(int i=0; i<oldAlgorithms.Length; i++)
			{
				// The tests are independent ifs, so repeats just OR the same flag again: {AES128,
				// TripleDES, AES128} gives TripleDES | AES128.
				if(oldAlgorithms[i] == EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm.TripleDES)
					result |= SSHCipherAlgorithm.TripleDES;
				if(oldAlgorithms[i] == EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm.Blowfish)
					result |= SSHCipherAlgorithm.Blowfish;
				if(oldAlgorithms[i] == EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm.AES128)
					result |= SSHCipherAlgorithm.AES128;
				if(oldAlgorithms[i] == EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm.AES192)
					result |= SSHCipherAlgorithm.AES192;
				if(oldAlgorithms[i] == EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm.AES256)
					result |= SSHCipherAlgorithm.AES256;
				if(oldAlgorithms[i] == EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm.AES_CTR_128)
					result |= SSHCipherAlgorithm.AES_CTR_128;
				if(oldAlgorithms[i] == EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm.AES_CTR_192)
					result |= SSHCipherAlgorithm.AES_CTR_192;
				if(oldAlgorithms[i] == EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm.AES_CTR_256)
					result |= SSHCipherAlgorithm.AES_CTR_256;
			}
			return result;
		}

  internal static EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm[]
  ToCipherAlgorithms ( EnterpriseDT.Net.Ssh.SSHCipherAlgorithm algorithms
)
		{
			// The output order comes from the order of the tests below, not from the input. For
			// example, TripleDES | Blowfish yields {Blowfish, TripleDES}, and zero yields an empty
			// array.
			System.Collections.ArrayList array = new System.Collections.ArrayList();
			if((algorithms & SSHCipherAlgorithm.Blowfish) != 0)
				array.Add(EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm.Blowfish);
			if((algorithms & SSHCipherAlgorithm.TripleDES) != 0)
				array.Add(EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm.TripleDES);
			if((algorithms & SSHCipherAlgorithm.AES128) != 0)
				array.Add(EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm.AES128);
			if((algorithms & SSHCipherAlgorithm.AES192) != 0)
				array.Add(EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm.AES192);
			if((algorithms & SSHCipherAlgorithm.AES256) != 0)
				array.Add(EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm.AES256);
			if((algorithms & SSHCipherAlgorithm.AES_CTR_128) != 0)
				array.Add(EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm.AES_CTR_128);
			if((algorithms & SSHCipherAlgorithm.AES_CTR_192) != 0)
				array.Add(EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm.AES_CTR_192);
			if((algorithms & SSHCipherAlgorithm.AES_CTR_256) != 0)
				array.Add(EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm.AES_CTR_256);
			// Passing the element type makes ToArray build a typed array that can be cast; the
			// parameterless overload returns object[], and this cast would fail.
			return (EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm[])array.ToArray(typeof(EnterpriseDT.Net.Ssh.Tallelio.SSHC.CipherAlgorithm));
		}
	}
}
