using System;
using System.Security.Cryptography;

namespace Ssl3PseudoRandom
{
	/// <summary>
	/// SSL3 v3 pseudo-random function.
	/// </summary>
	/// <remarks>
	/// See section 6.3 of the SSL 3 specification
	/// at http://wp.netscape.com/eng/ssl3.
	/// </remarks>
	internal class	Ssl3Prf : System.Security.Cryptography.DeriveBytes, System.IDisposable
	{
		private byte[]					secret;
		private byte[]					buffer;	// buffer for already generated data
		private byte[]					randomSeed;
		private bool					disposed;
		private System.Security.Cryptography.MD5		md5;
		private System.Security.Cryptography.SHA1		sha1;
		private int						iteration;	// index of the next block to generate

		/// <summary>
		/// Initializes a new instance of the <see cref="Ssl3Prf"/> class.
		/// </summary>
		/// <param name="secret">The secret used to generate the key.</param>
		/// <param name="clientRandom">The client random bytes used to generate the key.</param>
		/// <param name="serverRandom">The server random bytes used to generate the key.</param>
		/// <param name="clientFirst">Whether the client random bytes come first in the seed.</param>
		public			Ssl3Prf(byte[] secret, byte[] clientRandom, byte[] serverRandom, bool clientFirst)
		{
			if ( secret == null || clientRandom == null || serverRandom == null )
			{
				throw new System.ArgumentNullException();
			}
			if ( clientRandom.Length != 32 || serverRandom.Length != 32 )
			{
				throw new System.ArgumentException();
			}
			this.disposed = false;
			this.secret = (byte[])secret.Clone();
			this.randomSeed = new byte[64];
			if ( clientFirst )
			{
				System.Buffer.BlockCopy( clientRandom, 0, this.randomSeed, 0, 32 );
				System.Buffer.BlockCopy( serverRandom, 0, this.randomSeed, 32, 32 );
			}
			else
			{
				System.Buffer.BlockCopy( serverRandom, 0, this.randomSeed, 0, 32 );
				System.Buffer.BlockCopy( clientRandom, 0, this.randomSeed, 32, 32 );
			}
			this.md5 = new System.Security.Cryptography.MD5CryptoServiceProvider();
			this.sha1 = new System.Security.Cryptography.SHA1CryptoServiceProvider();
			this.Reset();
		}

		/// <summary>
		/// Outputs the next block of bytes.
		/// </summary>
		/// <returns>The pseudo-random output.</returns>
		protected byte[]			NextBlock()
		{
			if (this.iteration > 26)
			{
				throw new System.Security.Cryptography.CryptographicException("The SSL3 pseudo random function can only output 416 bytes.");
			}
			byte[] block = new byte[this.iteration];

			for (int i = 0; i < block.Length; i++)
			{
				block[i] = (byte)(64 + this.iteration);
			}

			sha1.TransformBlock(block, 0, block.Length, block, 0); 
			sha1.TransformBlock(secret, 0, secret.Length, secret, 0);
			sha1.TransformFinalBlock(randomSeed, 0, randomSeed.Length);
			md5.TransformBlock(secret, 0, secret.Length, secret, 0);
			md5.TransformFinalBlock(sha1.Hash, 0, 20);

			block = md5.Hash;

			sha1.Initialize();
			md5.Initialize();

			iteration++;
			return block;
		}

		/// <summary>
		/// Returns the pseudo-random key.
		/// </summary>
		/// <param name="cb">The number of bytes to return.</param>
		/// <returns>The pseudo-random key.</returns>
		public override byte[]		GetBytes(int cb)
		{
			if ( this.disposed )
			{
				throw new System.ObjectDisposedException( this.GetType().FullName );
			}
			if ( cb < 0 )
			{
				throw new System.ArgumentException();
			}
			byte[] result = new byte[cb];
			int offset = 0;

			while ( offset < result.Length )
			{
				if ( offset + this.buffer.Length >= cb )
				{
					System.Buffer.BlockCopy( this.buffer, 0, result, offset, cb - offset );
					byte[] remainder = new byte[this.buffer.Length - (cb - offset)];
					System.Buffer.BlockCopy( this.buffer, this.buffer.Length - remainder.Length, remainder, 0, remainder.Length );
					this.buffer = remainder;
					offset = result.Length;
				}
				else
				{
					System.Buffer.BlockCopy( this.buffer, 0, result, offset, this.buffer.Length );
					offset += this.buffer.Length;
					this.buffer = this.NextBlock();
				}
			}
			return result;
		}

		/// <summary>
		/// Resets the pseudo-random key.
		/// </summary>
		public override void		Reset()
		{
			if ( this.disposed )
			{
				throw new System.ObjectDisposedException( this.GetType().FullName );
			}
			this.iteration = 1;
			this.buffer = this.NextBlock();
		}

		#region IDisposable Members

		/// <summary>
		/// Releases all resources used by the <see cref="DeriveBytes"/> instance.
		/// </summary>
		public void		Dispose()
		{
			if ( !this.disposed )
			{
				this.disposed = true;
				if ( this.md5 != null ) this.md5.Clear();
				if ( this.sha1 != null ) this.sha1.Clear();
				if ( this.secret != null ) System.Array.Clear( this.secret, 0, this.secret.Length );
				if ( this.buffer != null ) System.Array.Clear( this.buffer, 0, this.buffer.Length );
				if ( this.randomSeed != null ) System.Array.Clear( this.randomSeed, 0, this.randomSeed.Length );
			}
		}

		/// <summary>
		/// Finalizes an instance of the <see cref="Ssl3Prf"/> class.
		/// </summary>
		~	Ssl3Prf()
		{
			this.Dispose();
		}
		#endregion
	}
}
