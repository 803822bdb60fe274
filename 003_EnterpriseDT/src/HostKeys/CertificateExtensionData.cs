namespace HostKeys
{
	/// <summary>
	/// Holds a host name, a trust flag and a key blob.
	/// </summary>
	internal class CertificateExtensionData
	{
		/// <summary>
		/// The host name.
		/// </summary>
        public string Host;
		/// <summary>
		/// Indicates whether the entry is trusted.
		/// </summary>
        public bool IsTrusted;
		/// <summary>
		/// The key blob.
		/// </summary>
        public byte[] KeyBlob;
		
		/// <summary>
		/// Constructor
		/// </summary>
        public CertificateExtensionData(string host, bool isTrusted, byte[] keyBlob) 
		{
			// The array reference itself is stored, so later changes to keyBlob by the caller show
			// through KeyBlob.
			this.Host = host;
			this.IsTrusted = isTrusted;
			this.KeyBlob = keyBlob;
		}
	}
}
