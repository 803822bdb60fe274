using System;
using System.Security.Cryptography;

using EnterpriseDT.Net.Ssh.Tallelio.PKI;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;

namespace DsaCrypto
{
	internal class DsaKeyPair : ZNhuehPmpZpKNtxx6kx.PublicKeyBase, IYw5sCPDYL1UyVIYQkj.ISignatureProvider, VKxtXdP0gIRZIgDJWmE.IKeyVerifier
	{
		public const int KeySize = 1024;

		UjpCMiPawIw8QrtG9Sk.DsaPublicKey publicKey;

		f3cuAEgvxw9DIsFnuY0.BigNumber privateKey;
		internal DsaKeyPair(f3cuAEgvxw9DIsFnuY0.BigNumber p,f3cuAEgvxw9DIsFnuY0.BigNumber g,f3cuAEgvxw9DIsFnuY0.BigNumber q,
			f3cuAEgvxw9DIsFnuY0.BigNumber y,f3cuAEgvxw9DIsFnuY0.BigNumber x)
		{
            publicKey = new UjpCMiPawIw8QrtG9Sk.DsaPublicKey(p, g, q, y);
            this.privateKey = x;
		}
		
		internal override PublicKeyAlgorithm Algorithm{get{return EnterpriseDT.Net.Ssh.Tallelio.SSHC.PublicKeyAlgorithm.DSA;}}
		internal override PublicKey PublicKey{get{return publicKey;}}
		internal f3cuAEgvxw9DIsFnuY0.BigNumber GetSecret()
		{
			return privateKey;
		}

		public byte[] Sign(byte[] b)
		{
			// Signing works modulo q, so every random k must lie in [1, q).
			f3cuAEgvxw9DIsFnuY0.BigNumber q = publicKey.ans;
			f3cuAEgvxw9DIsFnuY0.BigNumber k;
			f3cuAEgvxw9DIsFnuY0.BigNumber r;
			f3cuAEgvxw9DIsFnuY0.BigNumber s;
			do
			{
				k = RandomBelow(q);
				r = publicKey.tBdaGq364.LViuvRYMX(k,publicKey.k8EvfbG4b)%q;
				s = k.MfOOBvtLP(q)*(new f3cuAEgvxw9DIsFnuY0.BigNumber(b)+privateKey*r)%q;
			}while(r.hIvvAno2K() == 0 || s.hIvvAno2K() == 0);
			// Each half is b.Length bytes and r and s are right-aligned, so leading zero bytes are
			// kept. With a 20-byte b this gives 40 bytes: r in 0..19 and s in 20..39.
			byte[] buf = new byte[b.Length*2];
			byte[] r_b = r.JnO3QkC4d();
			byte[] s_b = s.JnO3QkC4d();
			Array.Copy(r_b,0,buf,b.Length-r_b.Length,r_b.Length);
			Array.Copy(s_b,0,buf,b.Length*2-s_b.Length,s_b.Length);
			return buf;
		}

		public void Verify(byte[] b,byte[] k)
		{
            publicKey.m4S0qY69s6(b, k);
		}

		internal static DsaKeyPair Generate(int i,Random rnd)
		{
			f3cuAEgvxw9DIsFnuY0.BigNumber one = new f3cuAEgvxw9DIsFnuY0.BigNumber(1);
			// The first element is the large modulus and the second is the 160-bit subgroup order.
			f3cuAEgvxw9DIsFnuY0.BigNumber[] xy = GeneratePrimes((uint)i,160,rnd);
			f3cuAEgvxw9DIsFnuY0.BigNumber x = xy[0];
			f3cuAEgvxw9DIsFnuY0.BigNumber y = xy[1];
			
			f3cuAEgvxw9DIsFnuY0.BigNumber g = FindGenerator(y,x,rnd);
			
			f3cuAEgvxw9DIsFnuY0.BigNumber _x = RandomBelow(y);

			f3cuAEgvxw9DIsFnuY0.BigNumber _y = g.LViuvRYMX(_x,x);

			// The argument order matches the constructor's (p, g, q, y, x).
			return new DsaKeyPair(x,g,y,_y,_x);
		}
		
		private static f3cuAEgvxw9DIsFnuY0.BigNumber RandomBelow(f3cuAEgvxw9DIsFnuY0.BigNumber bound)
		{
			f3cuAEgvxw9DIsFnuY0.BigNumber one = new f3cuAEgvxw9DIsFnuY0.BigNumber(1);
			int bits = (int)bound.abi();
			int len = (bits + 7) / 8;
			// One extra leading zero byte keeps the number positive.
			byte[] bytes = new byte[len + 1];
			RandomNumberGenerator rng = RandomNumberGenerator.Create();
			f3cuAEgvxw9DIsFnuY0.BigNumber v;
			do
			{
				byte[] tmp = new byte[len];
				rng.GetBytes(tmp);
				Array.Copy(tmp,0,bytes,1,len);
				bytes[0] = 0;
				// Clears the surplus high bits. For example, 161 bits needs 21 bytes, so 7 bits
				// are cleared and the candidate stays below 2^161.
				bytes[1] &= (byte)(0xFF >> (len * 8 - bits));
				v = new f3cuAEgvxw9DIsFnuY0.BigNumber(bytes);
			}while(v < one || !(v < bound));
			return v;
		}

		private static f3cuAEgvxw9DIsFnuY0.BigNumber[] GeneratePrimes(uint bitSize,int qBitSize,Random rnd)
		{
			f3cuAEgvxw9DIsFnuY0.BigNumber one = new f3cuAEgvxw9DIsFnuY0.BigNumber(1);

			f3cuAEgvxw9DIsFnuY0.BigNumber p,q,r;
			long[] rem, primes, rests;
			ab.PrimeSieve eratos=new ab.PrimeSieve(16000);
			uint primeNum = eratos.USj9n52vW()-1;
			int i, j;
			bool in_case;
			f3cuAEgvxw9DIsFnuY0.BigNumber P = null;
			f3cuAEgvxw9DIsFnuY0.BigNumber Q = null;

			Q = f3cuAEgvxw9DIsFnuY0.BigNumber.jv2tSZRVs(qBitSize, 20, rnd);

			primes = new long[primeNum];
			rem = new long[primeNum];
			rests = new long[primeNum];

			i = 0;
			for(int prime=2; prime != 0; prime=eratos.Sd0kkZPEW(prime))
			{
				primes[i] = prime;
				i++;
			}


			for(i=0;i < primeNum;i++)
			{
				// The residues are stored doubled because candidates step by 2Q, so each step adds
				// 2Q mod prime.
				rem[i] = (Q%new f3cuAEgvxw9DIsFnuY0.BigNumber(primes[i])).hIvvAno2K();

				rem[i] = (2 * rem[i]) % primes[i];
			}
			
			
			while(true)
			{
				p = new f3cuAEgvxw9DIsFnuY0.BigNumber();
				p.BoWqZZZqD((int)bitSize,rnd);
				p.NCYjBTGr2(bitSize-1);
				q = Q << 1;
				r = p%q;
				// Moves p down to a multiple of 2Q and then adds 1, so p - 1 is divisible by Q.
				p -= r;
				p += one;
				if(p.abi() > bitSize - 1)
				{					
					for(i=0;i<primeNum;i++)
					{
						rests[i] = (p%new f3cuAEgvxw9DIsFnuY0.BigNumber(primes[i])).hIvvAno2K();
					}
					r = Q << 1;
					
					// At most 2^24 steps are tried per base; if none works, a new random base is
					// drawn.
					for(i=0;i<1 << 24;i++)
					{
						in_case = true;
						// j starts at 1, which skips the prime 2; every candidate is already odd.
						for(j=1;j<primeNum;j++)
						{
							long _prime = primes[j];
							long _rest = rests[j];
							
							// One subtraction is enough because both the residue and the step are
							// below the prime.
							if(_rest >= _prime)_rest -= _prime;
							if(_rest == 0)in_case = false;
							rests[j] = _rest+rem[j];
						}
						if(in_case)
						{
							q = r*new f3cuAEgvxw9DIsFnuY0.BigNumber((long)i);
							P = p+q;
							if(P.abi() <= bitSize && P.abj(20))break;
						}
					}
					if(i<(1 << 24))break;
				}
			}

			return new f3cuAEgvxw9DIsFnuY0.BigNumber[]{P,Q};	// {p, q}
		}

		private static f3cuAEgvxw9DIsFnuY0.BigNumber FindGenerator(f3cuAEgvxw9DIsFnuY0.BigNumber q, f3cuAEgvxw9DIsFnuY0.BigNumber p,Random rnd)
		{
			f3cuAEgvxw9DIsFnuY0.BigNumber one = new f3cuAEgvxw9DIsFnuY0.BigNumber(1);
			f3cuAEgvxw9DIsFnuY0.BigNumber pm1 = p-new f3cuAEgvxw9DIsFnuY0.BigNumber(1);
			f3cuAEgvxw9DIsFnuY0.BigNumber rem = pm1 % q;

			// Returns null when q does not divide p - 1.
			if(rem.hIvvAno2K() != 0)
				return null;

			f3cuAEgvxw9DIsFnuY0.BigNumber e = pm1/q;
			
			f3cuAEgvxw9DIsFnuY0.BigNumber g;
			do
			{
				g = new f3cuAEgvxw9DIsFnuY0.BigNumber();
				g.BoWqZZZqD(p.abi(),rnd);
				g %= p;
				// Raising to (p-1)/q puts g in the subgroup of order q; the loop rejects 1.
				g = g.LViuvRYMX(e,p);
			}while(g == one);
			
			f3cuAEgvxw9DIsFnuY0.BigNumber check = g.LViuvRYMX(q,p);
			if(check != one)
				return null;
			else
				return g;
		}
	}
}
