/*
 * Reads a PuTTY version 2 private key file and turns it into an RSA, DSA or ECDSA key pair.
 * GetKeyPair first runs parseFile, which fills the fields table with the header values, decodes
 * the public blob into secretKey and the private blob into ciphertext, and sets encrypted when the
 * Encryption header is aes256-cbc. If the key is encrypted, the private blob is then decrypted
 * with a key derived from the passphrase. An HMAC-SHA1 over the headers and both blobs is checked
 * against Private-MAC, and only after it matches are the blobs read into key components.
 */
using System;
using System.Collections;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using EnterpriseDT.Net.Ssh.Tallelio.PKI;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Net.Ssh.Tallelio.SSHCV2;
using EnterpriseDT.Util.Debug;
using EnterpriseDT.Net.Ftp.Ssh;
using BigInteger = EnterpriseDT.Util.BigInteger;
namespace PuttyKeyFormat
{
	///<summary>Key codec for the PuTTY Private-Key format</summary>
    internal class PuttyPrivateKeyReader : KeyFormatBase
	{
		static private Logger log=Logger.GetLogger("PuTTYPrivateKeyFormat");
        /// <summary>
        /// Header name of the first recognised line; its value is the key algorithm name, later
        /// read back as fields[PUTTY].
        /// </summary>
        static private String PUTTY   = "PuTTY-User-Key-File-2";
        static private String ENCRYPT = "Encryption";
        static private String MACP    = "Private-MAC";
        static private String COMMENT = "Comment";
        /// <summary>
        /// Same text as MACP; used both for format detection and to look up the stored MAC value.
        /// </summary>
        static private String MACS    = "Private-MAC";

        /// <summary>
        /// Header name to value, filled by parseFile; Private-Lines and Private-MAC are stored here
        /// too, keyed by their text before ": ".
        /// </summary>
        private Hashtable fields;
        /// <summary>
        /// Base64-decoded Public-Lines blob; it is covered by the MAC and supplies the public key
        /// components.
        /// </summary>
        private byte[] secretKey;
        /// <summary>
        /// Base64-decoded Private-Lines blob, still encrypted when encrypted is set.
        /// </summary>
        private byte[] ciphertext;
        /// <summary>
        /// Set by parseFile only when the Encryption header equals aes256-cbc; any other value
        /// leaves the private blob treated as plaintext.
        /// </summary>
        private bool encrypted;

        public PuttyPrivateKeyReader()
        {
            fields = new Hashtable();
        }

        /// <summary>
        /// Decodes the whole file as ASCII and returns true when both the version 2 header name and
        /// the Private-MAC text appear anywhere, without checking their positions.
        /// </summary>
        public static bool IsPuttyFormat(byte[] file)
        {
            string str = Encoding.ASCII.GetString(file);

            if (str.IndexOf(PUTTY) >=0 && str.IndexOf(MACS) >=0) 
            {
                return true;
            }
            return false;			
        }

		public KeyPair GetKeyPair(byte[] secret,string passphrase)
		{
			log.Info("Unpacking puTTY formatted private key");
            // parseFile throws SFTPException on a truncated or malformed file before any
            // passphrase check is made.
            parseFile(secret);

			string err = null;
            // An encrypted key cannot be decrypted or MAC-checked without a passphrase, so a null
            // or empty one fails here.
            if(encrypted) {
				if (passphrase == null || passphrase.Length == 0) {
                    err = "A passphrase must be supplied";
                    log.Error(err);
					throw new SFTPException(err);
				}
			}			
			//  Extract the private key
			byte[] privateCiphertext = null;
           
            if (encrypted) {      // key is encrypted           

				// Convert the passphrase to a key
                SHA1CryptoServiceProvider sha1 = new SHA1CryptoServiceProvider();
                // The CryptoStream writes into Stream.Null, so it only feeds bytes into the SHA-1
                // transform; FlushFinalBlock finishes the hash so sha1.Hash can be read.
                CryptoStream cs = new CryptoStream(Stream.Null, sha1, CryptoStreamMode.Write);
                byte[] sequence = new byte[4];
                for(int i=0; i<4; i++) sequence[i]=0;
                byte[] iv = new byte[4];
                Array.Copy(sequence, iv, sequence.Length);
                cs.Write(sequence, 0, sequence.Length);
                sequence = Encoding.ASCII.GetBytes(passphrase);
                cs.Write(sequence, 0, sequence.Length);
                cs.FlushFinalBlock();
                cs.Close();
                byte[] hash = sha1.Hash; // Hash is first half of key
                // Resets the transform so the same object can compute the second hash.
                sha1.Initialize();
                cs = new CryptoStream(Stream.Null, sha1, CryptoStreamMode.Write);
                sequence = iv;
                // sequence now refers to the iv array itself, a zero copy of the counter, so
                // setting its last byte turns 00 00 00 00 into 00 00 00 01 for the second hash.
                sequence[sequence.Length-1] = 1;
                cs.Write(sequence, 0, sequence.Length);
                sequence = Encoding.ASCII.GetBytes(passphrase);
                cs.Write(sequence, 0, sequence.Length);
                cs.FlushFinalBlock();
                cs.Close();
                byte[] hash1 = sha1.Hash; // Second half of key

				// Concatenate the two hashes to provide the necessary key material
                byte[] key = new byte[32];
                using(MemoryStream ms = new MemoryStream()) {
                    ms.Write(hash, 0, hash.Length);
                    ms.Write(hash1, 0, hash1.Length);
                    // Two 20-byte SHA-1 outputs give 40 bytes, and the first 32 form the AES-256
                    // key: all 20 bytes of hash followed by the first 12 of hash1.
                    Array.Copy(ms.ToArray(), 0, key, 0, 32);
                }                     

				// Decrypt the encrypted portion using CBC mode and a zero IV
                byte[] zeroIV = new byte[32];
                for (int i=0; i<zeroIV.Length; i++) zeroIV[i] = 0;                
                // The cipher is chosen from the Encryption header text, which must have been
                // aes256-cbc for this branch to run.
                string cipher = (string)fields[ENCRYPT];
                CipherAlgorithm alg = CipherFactory.ParseAlgorithm(cipher);
                CipherTransform cbccipher = CipherFactory.CreateCipher(alg, key, zeroIV);
                privateCiphertext = new byte[ciphertext.Length];
                cbccipher.Decrypt(ciphertext, 0, ciphertext.Length, privateCiphertext, 0);
				// The MAC will flag incorrect passwords ...
			}
			else 
                privateCiphertext = ciphertext;  // not encrypted

			// Check the MAC ... SHA-1 HMAC using a secret dependent on the passphrase ...

			string alg1 = (string)fields[PUTTY];
			// Build a string containing the key material
			string cmac1 = (string)fields[ENCRYPT];
			string cmac2 = (string)fields[COMMENT];
            
			// The MAC input is the algorithm, encryption and comment header values followed by the
			// public blob and the decrypted private blob, in that order; any change to the order
			// or a value changes the MAC.
			KeyBlobBuilder infos = new KeyBlobBuilder();
            infos.WriteString(alg1);
			infos.WriteString(cmac1);
			infos.WriteString(cmac2);
			infos.WriteData(secretKey);
			infos.WriteData(privateCiphertext);
			byte[] build = infos.ToByteArray();

			// Prepare the MAC key
            SHA1CryptoServiceProvider sha1n = new SHA1CryptoServiceProvider();
            CryptoStream cs1 = new CryptoStream(Stream.Null, sha1n, CryptoStreamMode.Write);
            // The MAC key is SHA-1 of this fixed label followed by the passphrase when the key is
            // encrypted, or of the label alone when it is not.
            byte[] sequence1 = Encoding.ASCII.GetBytes("putty-private-key-file-mac-key");
            cs1.Write(sequence1, 0, sequence1.Length);
			if (encrypted) {
                sequence1 = Encoding.ASCII.GetBytes(passphrase);
                cs1.Write(sequence1, 0, sequence1.Length);
			}
            cs1.FlushFinalBlock();
            cs1.Close();
            byte[] mackey = sha1n.Hash;
            SHA1CryptoServiceProvider sha1c = new SHA1CryptoServiceProvider();
            CryptoStream cs2 = new CryptoStream(Stream.Null, sha1c, CryptoStreamMode.Write);
            SHA1CryptoServiceProvider sha1d = new SHA1CryptoServiceProvider();
            CryptoStream cs3 = new CryptoStream(Stream.Null, sha1d, CryptoStreamMode.Write);

            // HMAC-SHA1 uses two hashes: cs2 gets the inner pad and then the data, and its 20-byte
            // result is written after the outer pad into cs3.
            SHA1Inner(cs2, cs3, mackey);   // SHA-1((key xor 0x36) . inner)
            cs2.Write(build, 0, build.Length);
            cs2.FlushFinalBlock();
            cs2.Close();
            byte[] header = sha1c.Hash;
            cs3.Write(header, 0, header.Length);    // SHA-1 ( (key xor 0x5C) . hash)
            cs3.FlushFinalBlock();
            cs3.Close();
            byte[] computedMAC = sha1d.Hash;
            string hexMAC = HexEncoder.ToHex(computedMAC);
            
			// Verify the MAC ... the MAC verification will detect a bad passphrase ...           
            string mac1 = (string)fields[MACS];
            // The stored MAC is hex text; comparing upper-cased forms lets it match regardless of
            // letter case.
            if (mac1.ToUpper() != hexMAC.ToUpper()) {
                // Because the MAC key depends on the passphrase, a mismatch on an encrypted file
                // is reported as a wrong passphrase.
                string error = encrypted ? "Wrong passphrase" : "MAC failed";
                log.Error("MAC mismatch: " + error);
                throw new SFTPException(error);
            }

            // The public blob and the private plaintext are read as separate streams, each in the
            // order its fields appear.
            SSH2DataReader bufr = new SSH2DataReader(secretKey);
            SSH2DataReader bufr2 = new SSH2DataReader(privateCiphertext);

            // For the three NIST curves the whole public blob goes to PublicKeyFactory, and the
            // private blob supplies only the scalar d as a single string.
            if("ecdsa-sha2-nistp256"==alg1 || "ecdsa-sha2-nistp384" == alg1 || "ecdsa-sha2-nistp521" == alg1) 
            {
                PublicKeyAlgorithm algorithm = KeyAlgorithmMapper.FromName(alg1);
                ParsedPublicKey pk = (ParsedPublicKey)new PublicKeyFactory().CreateKey(secretKey, null);
                byte[] data = bufr2.ReadString();
                EnterpriseDT.BouncyCastle.Math.BigInteger d = new EnterpriseDT.BouncyCastle.Math.BigInteger(data);
                return new ECDSAKeyPair(pk.GetParameters(), algorithm, d);
            }
			else if("ssh-dss"==alg1) 
            {
				// Reads past the leading algorithm name so the reader is positioned at p.
				string pstr=Encoding.ASCII.GetString(bufr.ReadString());
				BigInteger p=bufr.ReadMPInt();
				BigInteger q=bufr.ReadMPInt();
				BigInteger g=bufr.ReadMPInt();
				BigInteger y=bufr.ReadMPInt();
                BigInteger x = bufr2.ReadMPInt();

                // The constructor takes g before q, unlike the read order p, q, g.
                return new DSAKeyPair(p, g, q, y, x);
            }
			else if("ssh-rsa"==alg1) 
            {
				string pstr=Encoding.ASCII.GetString(bufr.ReadString());//pstr is name of key algorithm.
				BigInteger e=bufr.ReadMPInt();
				BigInteger n=bufr.ReadMPInt();
                BigInteger d = bufr2.ReadMPInt();//private part starts here.
				BigInteger p=bufr2.ReadMPInt();
				BigInteger q=bufr2.ReadMPInt();
				BigInteger iqmp=bufr2.ReadMPInt();

                // Components are passed as e, d, n, iqmp, q, p, so p and q are swapped relative to
                // the order they were read.
                return new RSAKeyPair(e, d, n, iqmp, q, p);
            }
			// Any other algorithm name is rejected, after the MAC has already passed.
			throw new SFTPException("Unknown algorithm: " + alg1);
        }

        /// <summary>
        /// Writes the HMAC inner pad into cs1 and the outer pad into cs2: a 64-byte block of 0x36
        /// or 0x5c with the key XORed into its leading bytes, so a 20-byte SHA-1 key changes bytes
        /// 0 to 19, and a key longer than 64 bytes would throw IndexOutOfRangeException.
        /// </summary>
        private void SHA1Inner(CryptoStream cs1, CryptoStream cs2, byte[] mkey)
        {
            byte[] header = new byte[64];
            for (int i=0; i<header.Length; i++) header[i] = 0x36;
            for (int i=0; i<mkey.Length; i++) header[i] ^= mkey[i];
            cs1.Write(header, 0, header.Length);
            for (int i=0; i<header.Length; i++) header[i] = 0x5c;
            for (int i=0; i<mkey.Length; i++) header[i] ^= mkey[i];
            cs2.Write(header, 0, header.Length);
        }

        /// <summary>
        /// Parses in three phases: skip to the version header, read "Name: value" headers into
        /// fields, then collect the public and private Base64 line runs. Any early end of file
        /// throws SFTPException, and an IOException is rewrapped the same way.
        /// </summary>
        private void parseFile(byte[] file)
        {
            StreamReader br = new StreamReader(new MemoryStream(file), Encoding.ASCII);
            string line;
            string k;
            string v;
            StringBuilder sb = new StringBuilder();

            try
            {
                // get the algorithm ...
                // Read the file and pull out each field
                do 
                {
                    line = br.ReadLine();
                    // Lines before the header are skipped; reaching the end without one means the
                    // file is not in this format.
                    if (line == null) throw new SFTPException("Incorrect file format!");

                } while (!line.StartsWith(PUTTY));

                while (true) 
                {
                    // A header line needs ": " after at least one character; the first line
                    // without it ends the header phase and is kept as the first public Base64
                    // line.
                    int ind = line.IndexOf(": ");
                    if (ind > 0) 
                    {
                        // A trailing backslash marks a continued value: it is removed and the next
                        // line appended, so "Comment: ab\" followed by "cd" stores "abcd".
                        while (line.EndsWith("\\")) 
                        {
                            line = line.Substring(0, line.Length - 1);
                            string nextline = br.ReadLine();
                            if (nextline == null) throw new SFTPException("Incorrect file format!");
                            line += nextline;
                        }
                        k = line.Substring(0, ind);
                        v = line.Substring(ind + 2);
                        // A repeated header overwrites the earlier value.
                        fields[k] = v;
                        line = br.ReadLine();
                    }
                    else break;
                    if (line == null) throw new SFTPException("Incorrect file format!");
                }
                // Concatenate the public key lines until we reach Private-Lines:
                do 
                {
                    // Lines are appended up to the Private-Lines header; the Public-Lines count is
                    // not used to bound them.
                    sb.Append(line);
                    line = br.ReadLine();
                    if (line == null) throw new SFTPException("Invalid file format!");
                } while (!line.StartsWith("Private-Lines"));
                // Read off the Private-Lines tag and store for later use
                int ind1 = line.IndexOf(": ");
                // A Private-Lines line without ": " makes Substring throw
                // ArgumentOutOfRangeException, which is not rewrapped.
                k = line.Substring(0, ind1);
                v = line.Substring(ind1 + 2);
                fields[k] = v;
                // The joined public lines are decoded before the buffer is cleared for the private
                // lines.
                secretKey = Base64Codec.Decode(Encoding.ASCII.GetBytes(sb.ToString()));
                sb.Length = 0;
                while(true) 
                {
                    line = br.ReadLine();
                    if (line == null) throw new SFTPException("Invalid file format!");                
                    // Private lines run until the Private-MAC header, whose value is stored and
                    // ends parsing; any other line in between is treated as Base64.
                    if (line.StartsWith(MACP)) 
                    {
                        ind1 = line.IndexOf(": ");
                        k = line.Substring(0, ind1);
                        v = line.Substring(ind1 + 2);
                        fields[k] = v;
                        break;
                    }
                    else sb.Append(line);
                }
                ciphertext = Base64Codec.Decode(Encoding.ASCII.GetBytes(sb.ToString()));

                string alg = (string)fields[ENCRYPT];
                // The comparison is exact and case-sensitive.
                if ("aes256-cbc" == alg) 
                {
                    encrypted = true;
                }
            }
            catch (IOException ex)
            {
                throw new SFTPException(ex.Message);
            }
        }
    }
}
