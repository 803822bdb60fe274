using System;
using System.Security.Cryptography;
using System.Text;

namespace KeyDerivationBytes
{
	/// <summary>
	/// This class derives a Key from a hash value. 
	/// This class supersedes the PasswordDeriveBytes class for algorithms 
	/// that use KeySize to determine the number of bytes to return. 
	/// </summary>
	internal class KeyDeriveBytes : DeriveBytes , IDisposable
	{
		#region Private Members

		private PbkdfDerivation.PbkdfEngine engine=null;
		private bool disposed=false;

		#endregion
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="key"></param>
		/// <param name="salt"></param>
		/// <param name="authenticationTag"></param>
		public KeyDeriveBytes(byte[] key, string salt , byte[] authenticationTag)
		{
			// The string salt is encoded as ASCII, so non-ASCII characters do not keep their own
			// bytes.
			if(salt==null)
				throw new ArgumentNullException();
			else
				Initialize(key, Encoding.ASCII.GetBytes(salt), authenticationTag);
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="key"></param>
		/// <param name="salt"></param>
		/// <param name="authenticationTag"></param>
		public KeyDeriveBytes(byte[] key, byte[] salt, byte[] authenticationTag)
		{
			if(salt==null)
				throw new ArgumentNullException();
			else
				Initialize(key, salt, authenticationTag);
		}

		/// <summary>
		/// Creates the underlying derivation engine from the key and the
		/// salt joined with the authentication tag.
		/// </summary>
		/// <param name="key"></param>
		/// <param name="salt"></param>
		/// <param name="authenticationTag"></param>
		protected void Initialize(byte[] key, byte[] salt, byte[] authenticationTag)
		{
			// Salt is checked for null by the constructors, and key and tag are checked here.
			if(key==null || authenticationTag==null)
				throw new ArgumentNullException();

			disposed=false;

			//Merges both arrays
			byte[] both = new byte[salt.Length+authenticationTag.Length];
			
			//Copy array together
			Buffer.BlockCopy(salt, 0, both, 0, salt.Length);
			Buffer.BlockCopy(authenticationTag, 0, both, salt.Length, authenticationTag.Length);
			
			// Initiate new HMAC object
			engine = new PbkdfDerivation.PbkdfEngine(new SHA256Managed(), key, both); //SHA256 as default hash
		}
		
		/// <summary>
		/// Generates the deterministic key value from the knonw password, salt, and authentication tag.
		/// </summary>
		/// <param name="cb"> The number of key value to calculate</param>
		/// <returns></returns>
		public override byte[] GetBytes(int cb)
		{	
			if(disposed)
				throw new ObjectDisposedException(this.GetType().FullName);

			// Successive calls keep going through the output stream until Reset is called.
			return engine.GetBytes(cb);
		}

		/// <summary>
		/// Resets the object to its initial statei
		/// </summary>
		public override void Reset()
		{
			if(disposed)
				throw new ObjectDisposedException(this.GetType().FullName);
			engine.Reset();			
		}

		/// <summary>
		/// Releases all resources used by this class.
		/// </summary>
		public void Dispose()
		{
			if(!disposed)
			{
				// The flag is set before the engine is disposed, so a second Dispose, or the
				// finalizer after Dispose, does nothing.
				disposed = true;
				if (engine != null)
					engine.Dispose();
			}
		}

		/// <summary>
		/// The finalizer also disposes the engine, even though Dispose never suppresses
		/// finalization.
		/// </summary>
		~KeyDeriveBytes()
		{
			Dispose();
		}
	}
}
