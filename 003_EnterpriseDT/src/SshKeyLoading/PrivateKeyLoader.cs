namespace SshKeyLoading
{
    using EnterpriseDT.Net.Ssh.Tallelio.PKI;
    using System.IO;
		using System.Security;
    using KeyFormatParsers;

    /// <summary>
    /// A factory for creating key pairs from keyfiles.
    /// </summary>
    internal class PrivateKeyLoader
    {
        private static EnterpriseDT.Util.Debug.Logger log;

        static PrivateKeyLoader()
        {
            // Log entries appear under the name "PrivateKeyFactory", not the class name.
            log = EnterpriseDT.Util.Debug.Logger.GetLogger("PrivateKeyFactory");
        }

        /// <summary>
        /// Gets a keypair from the given keyfile contents.  The key format is detected from the contents.
        /// </summary>
        /// <param name="bytes">the contents of the keyfile</param>
        /// <param name="passphrase">the password with which the keyfile contents are
        /// encrypted</param>
        /// <returns>the public/private keypair</returns>
        internal KeyPair ParseKeyPair(byte[] bytes, string passphrase)
        {
            // An unrecognized format throws SFTPException here, before the passphrase is used.
            KeyFormatParser format = GetKeyFormat(bytes);
            return format.GetKeyPair(bytes, passphrase);
        }

        /// <summary>
        /// Gets a keypair from the given keyfile.  The key format is detected from the file contents.
        /// </summary>
        /// <param name="keyfile">the path of the keyfile</param>
        /// <param name="passphrase">the password with which the keyfile contents are
        /// encrypted</param>
        /// <returns>the public/private keypair</returns>
        internal KeyPair LoadKeyPair(string keyfile, string passphrase)
        {
            FileStream inFile = null;
            using (MemoryStream memory = new MemoryStream())
            {
                try
                {
                    // The file is copied in 1 KB chunks until Read returns 0 at end of file, so a
                    // file of any size is read whole.
                    byte[] buf = new byte[1024];
                    inFile = new FileStream(keyfile, FileMode.Open, FileAccess.Read);
                    int length = 0;
                    while ((length = inFile.Read(buf, 0, buf.Length)) != 0)
                    {
                        memory.Write(buf, 0, length);
                    }

                    // The finally block still closes the file when parsing returns or throws.
                    return ParseKeyPair(memory.ToArray(), passphrase);
                }
                finally
                {
                    // inFile is still null if opening failed (missing file or no access); that
                    // exception propagates.
                    if (inFile != null)
                    {
                        inFile.Close();
                    }
                    memory.Close();
                }
            }
        }

        private KeyFormatParser GetKeyFormat(byte[] data) {
            // The first test that accepts the data wins, so the order of these checks matters.
            if (EnterpriseDT.Net.Ftp.Ssh.OpenSSHPrivateKeyFormat.IsFormatted(data)) {
                return new EnterpriseDT.Net.Ftp.Ssh.OpenSSHPrivateKeyFormat();
            }
            if (SshComKeys.SshComKeyFormat.KZeaPAtFZEl(data)) {
                return new SshComKeys.SshComKeyFormat();
            }
            if (PuttyKeys.PuttyKeyFormat.IsFormatted(data)) {
                return new PuttyKeys.PuttyKeyFormat();
            }
            // The failure is logged before it is thrown.
            string description = "Failed to recognize key format.  Supported formats are OpenSSH, SSH.com and PuTTY.";
            log.Error(description);
            throw new EnterpriseDT.Net.Ftp.Ssh.SFTPException(description);
        }
    }
}
