/*
 * Holds the eight components of an RSA private key and can build one by parsing a DER-encoded
 * sequence of integers in the fixed order: modulus, public exponent, private exponent, the two
 * primes, their two exponents and the CRT coefficient. The parser consumes the reader in a single
 * forward pass, so the reader must be positioned at the outer SEQUENCE tag. The accessors return
 * the stored values.
 */
using ax;
using System.Security.Cryptography;
using d2SaJyPMKi0iPPcejHv;

namespace Crypto
{
	internal class RsaPrivateKey
	{
		private readonly BigNumber modulus;
		private readonly BigNumber publicExponent;
		private readonly BigNumber privateExponent;
		private readonly BigNumber primeP;
		private readonly BigNumber primeQ;
		private readonly BigNumber primeExponentP;
		private readonly BigNumber primeExponentQ;
		private readonly BigNumber crtCoefficient;

		/// <summary>
		/// Stores each component as given, without checking that the values are consistent with one
		/// another.
		/// </summary>
		public RsaPrivateKey(
			BigNumber modulus,
			BigNumber publicExponent,
			BigNumber privateExponent,
			BigNumber primeP,
			BigNumber primeQ,
			BigNumber primeExponentP,
			BigNumber primeExponentQ,
			BigNumber crtCoefficient )
		{
			this.modulus = modulus;
			this.publicExponent = publicExponent;
			this.privateExponent = privateExponent;
			this.primeP = primeP;
			this.primeQ = primeQ;
			this.primeExponentP = primeExponentP;
			this.primeExponentQ = primeExponentQ;
			this.crtCoefficient = crtCoefficient;
		}

		public BigNumber CrtCoefficient() { return this.crtCoefficient; }
		public BigNumber Modulus() { return this.modulus; }
		public BigNumber PrimeExponentP() { return this.primeExponentP; }
		public BigNumber PrimeExponentQ() { return this.primeExponentQ; }
		public BigNumber PrimeP() { return this.primeP; }
		public BigNumber PrimeQ() { return this.primeQ; }
		public BigNumber PrivateExponent() { return this.privateExponent; }
		public BigNumber PublicExponent() { return this.publicExponent; }

		/// <summary>
		/// Fields are read strictly in encoding order, so steps cannot be reordered. Nothing is
		/// read after the coefficient, so any trailing data stays unread in the reader.
		/// </summary>
		public static RsaPrivateKey ReadPrivateKey( DerReader reader )
		{
			// SEQUENCE
			reader.ExpectByte( 0x30 );
			// Called after the SEQUENCE tag and before the first INTEGER, and its result is
			// discarded.
			reader.po();

			// INTEGER, = 0
			reader.ExpectByte( 0x2 );
			// The leading integer is read only to move past it, and its value is never compared
			// with zero.
			reader.ReadLengthPrefixedBytes();

			// INTEGER, = modulus
			reader.ExpectByte( 0x2 );
			byte[] modulusBytes = reader.ReadLengthPrefixedBytes();

			// INTEGER, = publicExponent
			reader.ExpectByte( 0x2 );
			byte[] publicExponentBytes = reader.ReadLengthPrefixedBytes();

			// INTEGER, = privateExponent
			reader.ExpectByte( 0x2 );
			byte[] privateExponentBytes = reader.ReadLengthPrefixedBytes();

			// INTEGER, = prime1
			reader.ExpectByte( 0x2 );
			byte[] prime1Bytes = reader.ReadLengthPrefixedBytes();

			// INTEGER, = prime2
			reader.ExpectByte( 0x2 );
			byte[] prime2Bytes = reader.ReadLengthPrefixedBytes();

			// INTEGER, = exponent1
			reader.ExpectByte( 0x2 );
			byte[] exponent1Bytes = reader.ReadLengthPrefixedBytes();

			// INTEGER, = exponent2
			reader.ExpectByte( 0x2 );
			byte[] exponent2Bytes = reader.ReadLengthPrefixedBytes();

			// INTEGER, = coefficient
			reader.ExpectByte( 0x2 );
			byte[] coefficientBytes = reader.ReadLengthPrefixedBytes();

			// The argument order must match the constructor's parameters: prime1 becomes P, prime2
			// becomes Q, exponent1 goes with P and exponent2 with Q.
			return new RsaPrivateKey( new BigNumber( modulusBytes ),
				new BigNumber( publicExponentBytes ),
				new BigNumber( privateExponentBytes ),
				new BigNumber( prime1Bytes ),
				new BigNumber( prime2Bytes ),
				new BigNumber( exponent1Bytes ),
				new BigNumber( exponent2Bytes ),
				new BigNumber( coefficientBytes ) );
		}
	}
}
