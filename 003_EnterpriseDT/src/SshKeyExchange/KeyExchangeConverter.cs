/*
 * Converts between an array of SSHC key exchange methods and the SSHKeyExchangeMethod flag set, in
 * both directions. Going to flags, each listed method ORs in its flag; going back, each set flag
 * adds one array entry. Only four methods are mapped, so any other value is dropped both ways.
 */
using System;
using System.Collections;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Net.Ssh;

namespace SshKeyExchange {
    class KeyExchangeConverter {
internal static  EnterpriseDT.Net.Ssh.SSHKeyExchangeMethod  ToSshKeyExchangeMethod(EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod[] methods)
		{
			// Starts with no flags, so an empty array yields 0; methods must not be null.
			EnterpriseDT.Net.Ssh.SSHKeyExchangeMethod result = 0;
			// The checks are separate ifs ORed into result, so duplicates and any order give the
			// same flags.
			for (int i = 0 ; i < methods.Length ; i++ ) 
			{
				if (methods[i].Equals (EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod.DiffieHellmanGroupExchangeSha1)) 
				{
					result |= EnterpriseDT.Net.Ssh.SSHKeyExchangeMethod.DiffieHellmanGroupExchangeSha1;
				}
				if (methods[i].Equals (EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod.DiffieHellmanGroupExchangeSha256)) 
				{
					result |= EnterpriseDT.Net.Ssh.SSHKeyExchangeMethod.DiffieHellmanGroupExchangeSha256;
				}
				if (methods[i].Equals (EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod.DiffieHellmanGroup1Sha1)) 
				{
					result |= EnterpriseDT.Net.Ssh.SSHKeyExchangeMethod.DiffieHellmanGroup1Sha1;
				}
				if (methods[i].Equals (EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod.DiffieHellmanGroup14Sha1)) 
				{
					result |= EnterpriseDT.Net.Ssh.SSHKeyExchangeMethod.DiffieHellmanGroup14Sha1;
				}
			}
			return result;
		}

					
internal static EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod[] ToKeyExchangeMethods(EnterpriseDT.Net.Ssh.SSHKeyExchangeMethod methods)
		{
			System.Collections.ArrayList list = new System.Collections.ArrayList();
			// The output order is fixed by these lines, not by the input: flags from
			// [GroupExchangeSha256, Group1Sha1] come back as [Group1Sha1, GroupExchangeSha256].
			if ((methods & SSHKeyExchangeMethod.DiffieHellmanGroup1Sha1) != 0) list.Add (EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod.DiffieHellmanGroup1Sha1);
            if ((methods & SSHKeyExchangeMethod.DiffieHellmanGroup14Sha1) != 0) list.Add(EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod.DiffieHellmanGroup14Sha1);
			if ((methods & SSHKeyExchangeMethod.DiffieHellmanGroupExchangeSha1) != 0) list.Add (EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod.DiffieHellmanGroupExchangeSha1);
			if ((methods & SSHKeyExchangeMethod.DiffieHellmanGroupExchangeSha256) != 0) list.Add (EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod.DiffieHellmanGroupExchangeSha256);
			
			// The typed ToArray gives a KeyExchangeMethod[] rather than object[]; with no matching
			// flags it is empty.
			return (EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod[])list.ToArray(typeof(EnterpriseDT.Net.Ssh.Tallelio.SSHC.KeyExchangeMethod));
		}		
    }
}
