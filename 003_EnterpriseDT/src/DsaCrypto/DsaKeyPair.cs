/*
 * Holds a DSA key pair as public p, g, q, y and private x, signs digests, and passes verification
 * to the public key. Generate first calls GeneratePrimes for q and a prime p with q dividing p-1.
 * It then calls FindGenerator for g with g^q = 1 mod p and RandomBelow for x in [1, q). Finally it
 * sets y = g^x mod p.
 */
using System;
using System.Security.Cryptography;

using EnterpriseDT.Net.Ssh.Tallelio.PKI;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;

namespace DsaCrypto
{
	internal class DsaKeyPair : KeyPairModel.PublicKeyBase, SignatureProviders.ISignatureProvider, KeyVerifiers.IKeyVerifier
	{
		public const int KeySize = 1024;

		DsaPublicKeys.DsaPublicKey publicKey;

		BigNumbers.BigNumber privateKey;
		internal DsaKeyPair(BigNumbers.BigNumber p,BigNumbers.BigNumber g,BigNumbers.BigNumber q,
			BigNumbers.BigNumber y,BigNumbers.BigNumber x)
		{
            publicKey = new DsaPublicKeys.DsaPublicKey(p, g, q, y);
            this.privateKey = x;
		}
		
		internal override PublicKeyAlgorithm Algorithm{get{return EnterpriseDT.Net.Ssh.Tallelio.SSHC.PublicKeyAlgorithm.DSA;}}
		internal override PublicKey PublicKey{get{return publicKey;}}
		internal BigNumbers.BigNumber GetSecret()
		{
			return privateKey;
		}

		public byte[] Sign(byte[] b)
		{
			BigNumbers.BigNumber q = publicKey.ans;
			BigNumbers.BigNumber k;
			BigNumbers.BigNumber r;
			BigNumbers.BigNumber s;
			// Computes r = (g^k mod p) mod q and s = k^-1 (H + x*r) mod q with a fresh random k on
			// each try. The loop repeats while LongValue of r or s is 0.
			do
			{
				k = RandomBelow(q);
				r = publicKey.Generator.ModPow(k,publicKey.Prime)%q;
				s = k.ModInverse(q)*(new BigNumbers.BigNumber(b)+privateKey*r)%q;
			}while(r.LongValue() == 0 || s.LongValue() == 0);
			// The result is 2*b.Length bytes, with r right-aligned and zero-padded in the first
			// half and s in the second, so a 20-byte digest yields 40 bytes. b must be at least as
			// long as the byte form of r and of s.
			byte[] buf = new byte[b.Length*2];
			byte[] r_b = r.GetBytes();
			byte[] s_b = s.GetBytes();
			Array.Copy(r_b,0,buf,b.Length-r_b.Length,r_b.Length);
			Array.Copy(s_b,0,buf,b.Length*2-s_b.Length,s_b.Length);
			return buf;
		}

		public void Verify(byte[] b,byte[] k)
		{
            publicKey.Verify(b, k);
		}

		internal static DsaKeyPair Generate(int i,Random rnd)
		{
			BigNumbers.BigNumber one = new BigNumbers.BigNumber(1);
			// GeneratePrimes returns {p, q}, so here x is the prime p and y is q. The last line
			// passes them back in (p, g, q, y, x) order.
			BigNumbers.BigNumber[] xy = GeneratePrimes((uint)i,160,rnd);
			BigNumbers.BigNumber x = xy[0];
			BigNumbers.BigNumber y = xy[1];
			
			BigNumbers.BigNumber g = FindGenerator(y,x,rnd);
			
			BigNumbers.BigNumber _x = RandomBelow(y);

			BigNumbers.BigNumber _y = g.ModPow(_x,x);

			return new DsaKeyPair(x,g,y,_y,_x);
		}
		
		private static BigNumbers.BigNumber RandomBelow(BigNumbers.BigNumber bound)
		{
			BigNumbers.BigNumber one = new BigNumbers.BigNumber(1);
			int bits = (int)bound.BitCount();
			int len = (bits + 7) / 8;
			byte[] bytes = new byte[len + 1];
			RandomNumberGenerator rng = RandomNumberGenerator.Create();
			BigNumbers.BigNumber v;
			do
			{
				byte[] tmp = new byte[len];
				rng.GetBytes(tmp);
				Array.Copy(tmp,0,bytes,1,len);
				bytes[0] = 0;
				// The mask clears the bits above the bound's bit count. For example, a 10-bit
				// bound gives len 2 and a mask of 0xFF >> 6 = 0x03. Draws repeat until 1 <= v <
				// bound.
				bytes[1] &= (byte)(0xFF >> (len * 8 - bits));
				v = new BigNumbers.BigNumber(bytes);
			}while(v < one || !(v < bound));
			return v;
		}

		private static BigNumbers.BigNumber[] GeneratePrimes(uint bitSize,int qBitSize,Random rnd)
		{
			BigNumbers.BigNumber one = new BigNumbers.BigNumber(1);

			BigNumbers.BigNumber p,q,r;
			long[] rem, primes, rests;
			ab.PrimeSieve eratos=new ab.PrimeSieve(16000);
			uint primeNum = eratos.USj9n52vW()-1;
			int i, j;
			bool in_case;
			BigNumbers.BigNumber P = null;
			BigNumbers.BigNumber Q = null;

			Q = BigNumbers.BigNumber.GenPseudoPrime(qBitSize, 20, rnd);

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
				rem[i] = (Q%new BigNumbers.BigNumber(primes[i])).LongValue();

				rem[i] = (2 * rem[i]) % primes[i];
			}
			
			
			while(true)
			{
				p = new BigNumbers.BigNumber();
				p.BoWqZZZqD((int)bitSize,rnd);
				p.SetBit(bitSize-1);
				q = Q << 1;
				// Rounding p down to a multiple of 2Q and adding one makes p = 1 mod 2Q, so Q
				// divides p-1. The bit-count check rejects a p that fell below bitSize bits.
				r = p%q;
				p -= r;
				p += one;
				if(p.BitCount() > bitSize - 1)
				{					
					for(i=0;i<primeNum;i++)
					{
						rests[i] = (p%new BigNumbers.BigNumber(primes[i])).LongValue();
					}
					r = Q << 1;
					
					for(i=0;i<1 << 24;i++)
					{
						in_case = true;
						// The loop starts at j = 1 to skip the prime 2, because every candidate p
						// + i*2Q is odd. rests[j] tracks the candidate mod primes[j] and advances
						// by rem[j] = 2Q mod primes[j] each step. For example, with prime 3, rest
						// 1 and rem 2, the next candidate's rest is 0, so that candidate is
						// rejected.
						for(j=1;j<primeNum;j++)
						{
							long _prime = primes[j];
							long _rest = rests[j];
							
							if(_rest >= _prime)_rest -= _prime;
							if(_rest == 0)in_case = false;
							rests[j] = _rest+rem[j];
						}
						if(in_case)
						{
							q = r*new BigNumbers.BigNumber((long)i);
							P = p+q;
							if(P.BitCount() <= bitSize && P.IsProbablePrime(20))break;
						}
					}
					// If 2^24 candidates pass without a prime, a new random p is drawn.
					if(i<(1 << 24))break;
				}
			}

			return new BigNumbers.BigNumber[]{P,Q};	// {p, q}
		}

		private static BigNumbers.BigNumber FindGenerator(BigNumbers.BigNumber q, BigNumbers.BigNumber p,Random rnd)
		{
			BigNumbers.BigNumber one = new BigNumbers.BigNumber(1);
			BigNumbers.BigNumber pm1 = p-new BigNumbers.BigNumber(1);
			// Returns null when q does not divide p-1 or the final g^q check fails. For example, p
			// = 23 and q = 11 give e = 2, a draw of 5 gives g = 2, and 2^11 mod 23 = 1.
			BigNumbers.BigNumber rem = pm1 % q;

			if(rem.LongValue() != 0)
				return null;

			BigNumbers.BigNumber e = pm1/q;
			
			BigNumbers.BigNumber g;
			do
			{
				g = new BigNumbers.BigNumber();
				g.BoWqZZZqD(p.BitCount(),rnd);
				g %= p;
				g = g.ModPow(e,p);
			}while(g == one);
			
			BigNumbers.BigNumber check = g.ModPow(q,p);
			if(check != one)
				return null;
			else
				return g;
		}
	}
}
