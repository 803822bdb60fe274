// Missing core of 003, written from its callers (EnterpriseDT/Net/Ftp/Ssl/SSLFTPCertificate.cs, CertForm):
// the certificate classes of EnterpriseDT.Mentalis.Security.Certificates, built on the framework's
// X509Certificate2 and X509Store. Only the members that the callers use.
using System;
using System.Collections.Generic;
using System.IO;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using EnterpriseDT.Mentalis.Security.Certificates;

namespace EnterpriseDT.Mentalis.Security.Certificates
{
    /// <summary>The certificate store locations (the framework's X509Store knows CurrentUser and LocalMachine).</summary>
    public enum StoreLocation
    {
        /// <summary>
        /// CertificateStore maps CurrentUser, CurrentUserGroupPolicy and Users to the framework's
        /// CurrentUser location, and every other value here to LocalMachine.
        /// </summary>
        CurrentUser,
        LocalMachine,
        CurrentUserGroupPolicy,
        LocalMachineGroupPolicy,
        LocalMachineEnterprise,
        Services,
        Users
    }

    /// <summary>A certificate store opened by name ("ROOT", "CA", "MY", "SPC").</summary>
    public class CertificateStore : IDisposable
    {
        /// <summary>
        /// Opened read-write by the constructor and closed by Dispose; Import, Remove and
        /// GetCertificates all act on this one open store.
        /// </summary>
        private readonly X509Store store;

        public CertificateStore(StoreLocation location, string name)
        {
            // Only three values lead to CurrentUser; for example Services or
            // LocalMachineEnterprise both open the LocalMachine store of the same name.
            System.Security.Cryptography.X509Certificates.StoreLocation native =
                location == StoreLocation.CurrentUser || location == StoreLocation.CurrentUserGroupPolicy || location == StoreLocation.Users
                ? System.Security.Cryptography.X509Certificates.StoreLocation.CurrentUser
                : System.Security.Cryptography.X509Certificates.StoreLocation.LocalMachine;
            store = new X509Store(name, native);
            // ReadWrite is needed so that Import and Remove can change the store, not only list
            // it.
            store.Open(OpenFlags.ReadWrite);
        }

        public void Import(CertificateModel.CertificateChainElement certificate)
        {
            // Adds the framework certificate wrapped by the element, so a certificate that carries
            // a private key is added together with it.
            store.Add(certificate.Certificate);
        }

        public void Remove(CertificateModel.CertificateChainElement certificate)
        {
            store.Remove(certificate.Certificate);
        }

        public CertificateModel.CertificateChainElement[] GetCertificates()
        {
            List<CertificateModel.CertificateChainElement> list = new List<CertificateModel.CertificateChainElement>();
            // Each certificate of the store becomes one new element, in the collection's order; an
            // empty store gives an empty array.
            foreach (X509Certificate2 c in store.Certificates)
            {
                list.Add(new CertificateModel.CertificateChainElement(c));
            }
            return list.ToArray();
        }

        public void Dispose()
        {
            store.Close();
        }
    }

    /// <summary>One attribute (OID and value) of a distinguished name.</summary>
    public class DistinguishedNameItem
    {
        private readonly string oid;
        private readonly string value;

        public DistinguishedNameItem(string oid, string value)
        {
            this.oid = oid;
            this.value = value;
        }

        public string GetOidString() { return oid; }
        public string GetValue() { return value; }
    }

    /// <summary>The attributes of a distinguished name, in order.</summary>
    public class EncodedDistinguishedName
    {
        /// <summary>
        /// Short attribute names from the decoded name text, matched without regard to case; S and
        /// ST give the same OID, as do E and EMAILADDRESS.
        /// </summary>
        private static readonly Dictionary<string, string> oids = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
        {
            { "CN", "2.5.4.3" }, { "C", "2.5.4.6" }, { "L", "2.5.4.7" }, { "S", "2.5.4.8" }, { "ST", "2.5.4.8" },
            { "STREET", "2.5.4.9" }, { "O", "2.5.4.10" }, { "OU", "2.5.4.11" }, { "T", "2.5.4.12" },
            { "E", "1.2.840.113549.1.9.1" }, { "EMAILADDRESS", "1.2.840.113549.1.9.1" }
        };

        private readonly List<DistinguishedNameItem> items = new List<DistinguishedNameItem>();

        public EncodedDistinguishedName(X500DistinguishedName name)
        {
            // Decoding with UseNewLines gives one attribute per line; splitting on both CR and LF
            // with RemoveEmptyEntries works whether the lines end in CRLF or LF alone.
            foreach (string line in name.Decode(X500DistinguishedNameFlags.UseNewLines).Split(new[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries))
            {
                int eq = line.IndexOf('=');
                // A line with no '=' or one that starts with '=' has no key and is skipped.
                if (eq <= 0) continue;
                string key = line.Substring(0, eq).Trim();
                string oid;
                // A name not in the table keeps its text as the OID, with a leading "OID."
                // removed, so "OID.1.2.3" gives "1.2.3".
                if (!oids.TryGetValue(key, out oid)) oid = key.StartsWith("OID.") ? key.Substring(4) : key;
                // The value is trimmed and its surrounding quotes removed, so O="A, B" gives the
                // value A, B.
                items.Add(new DistinguishedNameItem(oid, line.Substring(eq + 1).Trim().Trim('"')));
            }
        }

        public int GetCount() { return items.Count; }
        /// <summary>
        /// Items keep the order of the decoded lines; an index outside 0..GetCount()-1 throws from
        /// the list indexer.
        /// </summary>
        public DistinguishedNameItem GetItem(int index) { return items[index]; }
    }

    /// <summary>An X.509 extension.</summary>
    public class CertificateExtension
    {
        private readonly X509Extension extension;

        public CertificateExtension(X509Extension extension)
        {
            this.extension = extension;
        }

        public string OidString { get { return extension.Oid.Value; } }
        public bool IsCritical { get { return extension.Critical; } }
        /// <summary>
        /// The raw encoded bytes of the extension value, returned as the framework gives them,
        /// without further decoding.
        /// </summary>
        public byte[] Value { get { return extension.RawData; } }
    }
}

namespace CertificateModel
{
    /// <summary>A certificate (with its private key when one is associated), as a chain element.</summary>
    public class CertificateChainElement : IDisposable
    {
        /// <summary>
        /// AssociatePrivateKeyFile replaces this with a new certificate that carries the key, and
        /// Dispose sets it to null.
        /// </summary>
        private X509Certificate2 certificate;

        internal CertificateChainElement(X509Certificate2 certificate)
        {
            this.certificate = certificate;
        }

        public CertificateChainElement(IntPtr handle, bool duplicate)
        {
            // Builds the framework certificate from the certificate context behind the handle.
            certificate = new X509Certificate2(handle);
        }

        internal X509Certificate2 Certificate { get { return certificate; } }

        public IntPtr Handle { get { return certificate.Handle; } }

        public static CertificateChainElement FromDER(byte[] der)
        {
            return new CertificateChainElement(new X509Certificate2(der));
        }

        public static CertificateChainElement FromCERFormat(string fileName)
        {
            // A CER file is read whole and handed to FromDER as DER bytes.
            return FromDER(File.ReadAllBytes(fileName));
        }

        public static CertificateChainElement FromPEMFormat(string fileName)
        {
            string text = File.ReadAllText(fileName);
            const string begin = "-----BEGIN CERTIFICATE-----";
            const string end = "-----END CERTIFICATE-----";
            // Only the first BEGIN and the first END marker are used, so a file holding several
            // certificates yields the first one.
            int b = text.IndexOf(begin);
            int e = text.IndexOf(end);
            // Throws when a marker is missing or END comes before BEGIN.
            if (b < 0 || e < b)
            {
                throw new CryptographicException("No PEM certificate in " + fileName);
            }
            // The text between the markers: with BEGIN at 0 and END at 100, the 27-character
            // marker leaves 73 characters starting at 27; FromBase64String skips the line breaks
            // in them.
            string base64 = text.Substring(b + begin.Length, e - b - begin.Length);
            return FromDER(Convert.FromBase64String(base64));
        }

        public static CertificateChainElement FromPFX(string fileName, string password)
        {
            return FromPFX(fileName, password, false);
        }

        public static CertificateChainElement FromPFX(string fileName, string password, bool exportable)
        {
            return FromPFX(File.ReadAllBytes(fileName), password, exportable);
        }

        public static CertificateChainElement FromPFX(byte[] buffer, string password, bool exportable)
        {
            // Exportable lets the private key be exported later, which ToPFXFormat needs to
            // include it.
            X509KeyStorageFlags flags = exportable ? X509KeyStorageFlags.Exportable : X509KeyStorageFlags.DefaultKeySet;
            return new CertificateChainElement(new X509Certificate2(buffer, password, flags));
        }

        public void AssociatePrivateKeyFile(string pvkFileName, string password)
        {
            AssociatePrivateKeyFile(pvkFileName, password, false);
        }

        /// <summary>
        /// Reads a private key file in the PVK format (header, then a PRIVATEKEYBLOB) and joins it
        /// to the certificate. Only unencrypted PVK files are read.
        /// </summary>
        public void AssociatePrivateKeyFile(string pvkFileName, string password, bool exportable)
        {
            using (BinaryReader r = new BinaryReader(File.OpenRead(pvkFileName)))
            {
                // The first 32-bit value, read little-endian, must equal the PVK signature, or the
                // file is refused before anything else is read.
                if (r.ReadUInt32() != 0xb0b5f11e)
                {
                    throw new CryptographicException(pvkFileName + " is not a PVK file");
                }
                // The header is six 32-bit values in this order, 24 bytes; the two read here are
                // not used.
                r.ReadUInt32(); // reserved
                r.ReadUInt32(); // key type
                uint encrypted = r.ReadUInt32();
                int saltLength = r.ReadInt32();
                int keyLength = r.ReadInt32();
                if (encrypted != 0)
                {
                    throw new CryptographicException("Encrypted PVK files are not supported");
                }
                // The salt is skipped; the key blob of keyLength bytes follows it.
                r.ReadBytes(saltLength);
                byte[] blob = r.ReadBytes(keyLength);
                RSACryptoServiceProvider rsa = new RSACryptoServiceProvider();
                // ImportCspBlob reads the PRIVATEKEYBLOB into the RSA provider.
                rsa.ImportCspBlob(blob);
                // A new certificate is built from the raw bytes with the chosen key storage flags;
                // the key is set on it and it replaces the field only after every step succeeded.
                X509Certificate2 withKey = new X509Certificate2(certificate.RawData, (string)null,
                    exportable ? X509KeyStorageFlags.Exportable : X509KeyStorageFlags.DefaultKeySet);
                withKey.PrivateKey = rsa;
                certificate = withKey;
            }
        }

        public void ExportCertificate(string fileName)
        {
            // Exporting as Cert writes the DER encoding, the same bytes FromCERFormat reads back.
            File.WriteAllBytes(fileName, certificate.Export(X509ContentType.Cert));
        }

        public byte[] ToPEMFormat()
        {
            StringBuilder sb = new StringBuilder("-----BEGIN CERTIFICATE-----\n");
            // InsertLineBreaks splits the Base64 into 76-character lines ending in CRLF; these are
            // turned into LF so every line of the PEM text ends in LF.
            sb.Append(Convert.ToBase64String(certificate.RawData, Base64FormattingOptions.InsertLineBreaks).Replace("\r\n", "\n"));
            sb.Append("\n-----END CERTIFICATE-----\n");
            return Encoding.ASCII.GetBytes(sb.ToString());
        }

        public byte[] ToPFXFormat(string password, bool withPrivateKeys, bool withParents)
        {
            // When no key is wanted or none is present, a copy made from the raw bytes alone is
            // exported, so the PFX holds the certificate only; the password protects the PFX
            // either way.
            if (!withPrivateKeys || !certificate.HasPrivateKey)
            {
                return new X509Certificate2(certificate.RawData).Export(X509ContentType.Pfx, password);
            }
            return certificate.Export(X509ContentType.Pfx, password);
        }

        public void ToPFXFormat(string fileName, string password, bool withPrivateKeys, bool withParents)
        {
            File.WriteAllBytes(fileName, ToPFXFormat(password, withPrivateKeys, withParents));
        }

        public string GetBase64String()
        {
            return Convert.ToBase64String(certificate.RawData);
        }

        public X509Certificate ToX509Certificate()
        {
            return new X509Certificate(certificate.RawData);
        }

        /// <summary>
        /// SimpleName of the subject; GetIssuerNameInfo passes true to get the issuer's.
        /// </summary>
        public string GetNameInfo() { return certificate.GetNameInfo(X509NameType.SimpleName, false); }
        public string GetIssuerNameInfo() { return certificate.GetNameInfo(X509NameType.SimpleName, true); }
        public EncodedDistinguishedName GetSubject() { return new EncodedDistinguishedName(certificate.SubjectName); }
        public byte[] GetSerialNumber() { return certificate.GetSerialNumber(); }
        public string GetSerialNumberString() { return certificate.SerialNumber; }
        public DateTime GetEffectiveDate() { return certificate.NotBefore; }
        public DateTime GetExpirationDate() { return certificate.NotAfter; }
        /// <summary>
        /// Null when the public key is not an RSA key, because of the as cast.
        /// </summary>
        public RSA GetPublicKey() { return certificate.PublicKey.Key as RSA; }
        /// <summary>
        /// Null when no private key is associated or the key is not RSA.
        /// </summary>
        public RSA GetPrivateKey() { return certificate.HasPrivateKey ? certificate.PrivateKey as RSA : null; }
        public string GetKeyAlgorithm() { return certificate.GetKeyAlgorithm(); }
        public byte[] GetKeyAlgorithmParameters() { return certificate.GetKeyAlgorithmParameters(); }
        public string GetKeyAlgorithmParametersString() { return certificate.GetKeyAlgorithmParametersString(); }

        public CertificateExtension[] GetExtensions()
        {
            List<CertificateExtension> list = new List<CertificateExtension>();
            foreach (X509Extension e in certificate.Extensions) list.Add(new CertificateExtension(e));
            return list.ToArray();
        }

        public CertificateChain GetCertificateChain()
        {
            // The chain is built only when GetChain is called, each time anew.
            return new CertificateChain(certificate);
        }

        public void Dispose()
        {
            certificate = null;
        }
    }

    /// <summary>The chain of a certificate up to its root, as far as the local stores know it.</summary>
    public class CertificateChain
    {
        private readonly X509Certificate2 certificate;

        public CertificateChain(X509Certificate2 certificate)
        {
            this.certificate = certificate;
        }

        public CertificateChainElement[] GetChain()
        {
            X509Chain chain = new X509Chain();
            // Revocation is not checked, so building needs no revocation lists.
            chain.ChainPolicy.RevocationMode = X509RevocationMode.NoCheck;
            // The result of Build is not checked: whatever elements it found are returned, even
            // for an untrusted or partial chain.
            chain.Build(certificate);
            List<CertificateChainElement> list = new List<CertificateChainElement>();
            // Elements run from the certificate itself up towards the root.
            foreach (X509ChainElement e in chain.ChainElements) list.Add(new CertificateChainElement(e.Certificate));
            // When Build found no elements, the certificate alone is returned, so the array is
            // never empty.
            if (list.Count == 0) list.Add(new CertificateChainElement(certificate));
            return list.ToArray();
        }
    }
}
