using System;
using EnterpriseDT.Util;
using EnterpriseDT.Net.Ssh.Tallelio.PKI;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;


namespace DsaKeys
{
	/// <summary>
	/// DSA public key.
	/// </summary>
	internal class DsaPublicKey : PublicKey, IPublicKeyVerifier
	{		
		/// <summary>
		/// r and s are each 20 bytes, so a signature blob is 40 bytes: r first, then s.
		/// </summary>
		internal const int SignaturePartLength = 20;
		internal const int SIG_BLOB_SZ = SignaturePartLength*2;
		
		internal BigInteger Prime;
		internal BigInteger Generator;
		internal BigInteger SubgroupOrder;
		internal BigInteger PublicValue;

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="p">P (prime) parameter</param>
		/// <param name="g">G (generator) parameter</param>
		/// <param name="q">Q (subgroup order) parameter</param>
		/// <param name="y">Y (public) parameter</param>
        internal DsaPublicKey(BigInteger p, BigInteger g, BigInteger q, BigInteger y) 
		{
			this.Prime = p;
			this.Generator = g;
			this.SubgroupOrder = q;
			this.PublicValue = y;
		}

		/// <summary>
		/// Test specified object for equality with this object. All 
		/// parameters are compared.
		/// </summary>
		/// <param name="o">The object to test for equality</param>
		/// <returns>true if all parameters are identical, <c>false</c> otherwise</returns>
        public override bool Equals(Object o)
		{
			if (!(o is DsaPublicKey))
				return false;
			DsaPublicKey dpk=(DsaPublicKey)o;
			if(dpk.GetPrime().Equals(Prime) &&
				dpk.GetGenerator().Equals(Generator) &&
				dpk.GetSubgroupOrder().Equals(SubgroupOrder) &&
				dpk.GetPublicValue().Equals(PublicValue))
				return true;
			return false;
		}

		/// <summary>
		/// Return this public key as a string
		/// </summary>
		/// <returns>the public key string</returns>
        public override System.String ToString()
		{
			return Prime.ToString()+Generator.ToString()+SubgroupOrder.ToString()+PublicValue.ToString();
		}

		/// <summary>
		/// Compute hash of DsaPublicKey for the Hashtable
		/// </summary>
		/// <returns>The hash as an <c>int</c></returns>
        public override int GetHashCode()
		{
			// Keys that are equal under Equals have equal IntValue results for all four
			// parameters, so they get the same hash.
			int h0=Prime.IntValue();
			int h1=Generator.IntValue();
			int h2=SubgroupOrder.IntValue();
			int h3=PublicValue.IntValue();
			return h0^h1^h2^h3;
		}

		/// <summary>
		/// Get the public key algorithm
		/// </summary>
		internal override PublicKeyAlgorithm Algorithm 
        {
            get { return PublicKeyAlgorithm.DSA; }
		}

		/// <summary>
		/// Get P (prime) parameter
		/// </summary>
        internal BigInteger GetPrime() {return Prime;}

		/// <summary>
		/// Get Q (subgroup order) parameter
		/// </summary>
        internal BigInteger GetSubgroupOrder() {return SubgroupOrder;}

		/// <summary>
		/// Get G (generator) parameter
		/// </summary>
        internal BigInteger GetGenerator() {return Generator;}

		/// <summary>
		/// Get Y (public) parameter
		/// </summary>
        internal BigInteger GetPublicValue() {return PublicValue;}

		/// <summary>
		/// Write the key parameters in the order P, Q, G, Y.
		/// </summary>
		/// <param name="h">the data writer</param>
        internal override void WriteKeyFields(IDataWriter h) 
		{
			// The write order is P, Q, G, Y, not the P, G, Q, Y order of the constructor. Changing
			// it changes the written key data.
			h.Write(Prime);
			h.Write(SubgroupOrder);
			h.Write(Generator);
			h.Write(PublicValue);
		}

		/// <summary>
		/// Verify a DSA signature using this public key.
		/// </summary>
		/// <param name="sig">
		/// the signature blob received from remote step. Should be {r,s} as uint160
		/// </param>
		/// <param name="message">
		/// the original message which produced the signature
		/// </param>
		/// <exception cref="VerifyException">
		/// thrown if verification won't be passed
		/// </exception>
        public void Verify(byte[] sig, byte[] message)
		{
			// Any length other than 40 bytes is rejected, longer blobs as well as shorter ones.
			if(sig.Length!=SIG_BLOB_SZ)
				throw new VerifyException( 
					"DSA: sigblob length of "+sig.Length+" bytes "
					+"< required "+SIG_BLOB_SZ+" bytes");

			byte[] rb=new byte[SignaturePartLength];
			byte[] sb=new byte[SignaturePartLength];
			// Bytes 0 to 19 become r and bytes 20 to 39 become s.
			Array.Copy(sig, 0, rb, 0, rb.Length);
			Array.Copy(sig, rb.Length , sb, 0, sb.Length);
			
			BigInteger r=new BigInteger(rb);
			BigInteger s=new BigInteger(sb);

			// w = s^-1 mod q. The values u1 = m·w mod q and u2 = r·w mod q follow on the next two
			// lines.
			BigInteger sinv=s.modInverse(SubgroupOrder);
            // The message bytes are used directly as the integer m, with no hashing in this
            // method.
            BigInteger MsInv=new BigInteger(message)*sinv%SubgroupOrder;
			BigInteger RsInv=r*sinv%SubgroupOrder;

			// v = (g^u1 · y^u2 mod p) mod q. The signature is accepted only when v equals r.
			BigInteger maybeR = Generator.modPow(MsInv,Prime)*PublicValue.modPow(RsInv,Prime)%Prime%SubgroupOrder;
			if(maybeR!=r)
				throw new VerifyException("DSA: failed to verify");
			// silently return
		}
	}
}
