using System;
using System.IO;
using System.Collections;
using System.Text;
using System.ComponentModel;
using System.Windows.Forms;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using EnterpriseDT.Util.Debug;
using EnterpriseDT.Mentalis.Security.Certificates;
using StoreLocation = EnterpriseDT.Mentalis.Security.Certificates.StoreLocation;
using EnterpriseDT.Net.Ftp.Design;
using EnterpriseDT.Net.Ftp.Ssl;

namespace EnterpriseDT.Net.Ftp.Ssl {
    /// <summary>
    /// Represents an X.509 certificate stored using DER encoding.
    /// </summary>
	public class SSLFTPCertificate : IDisposable {

		private CertificateModel.CertificateChainElement cert;
		private SSLFTPExtension[] extensions;
		private SSLFTPCertificate[] chain;
		private string certificateFileName;
		private string certificateFilePassword;
		private string privateKeyFileName;
		private string privateKeyFilePassword;

		/// <summary>
		/// Used for certificates that did not come from a file, such as store and chain entries.
		/// All file names and passwords stay null.
		/// </summary>
		internal SSLFTPCertificate(CertificateModel.CertificateChainElement certificate) : this(certificate, null, null, null, null) {}
		internal SSLFTPCertificate(CertificateModel.CertificateChainElement certificate, String certFile, String certFilePassword, String keyFile, String keyFilePassword) {
			// chain and extensions start null, meaning "not yet built"; the properties fill them
			// on first access.
			cert = certificate;
			chain = null;
			extensions = null;
			certificateFileName = certFile;
			certificateFilePassword = certFilePassword;
			privateKeyFileName = keyFile;
			privateKeyFilePassword = keyFilePassword;
		}



		#region Static Methods

		///<summary>Creates a new <see cref="SSLFTPCertificate" /> using a certificate file encoded using DER encoding and a private key file.</summary>
		///<param name="cerFileName">Full path of the file that contains the certificate file using DER encoding.</param>
		///<param name="pvkFileName">Full path of the file that contains the certificate's private key.</param>
		///<param name="pvkPassword">The password used to encrypt/decrypt the private key.</param>
		///<returns>A  new <see cref="SSLFTPCertificate" />.</returns>
		///<exception cref="SSLFTPException">The specified files could not be accessed.</exception>
		///<exception cref="SSLFTPException">The CER file does not contain a X.509 certificate encoded using DER encoding.</exception>
        ///<exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
		[Obsolete("Use CreateFromCER and AssociatePrivateKey.")]
        [EditorBrowsable(EditorBrowsableState.Never)]
        public static SSLFTPCertificate CreateFromCER_PVK(String cerFileName, String pvkFileName, String pvkPassword) {
			CertificateModel.CertificateChainElement cert;
			// The certificate is read before the key file, so a bad certificate file fails without
			// opening the key file.
			cert = CertificateModel.CertificateChainElement.FromCERFormat(cerFileName);
			cert.AssociatePrivateKeyFile(pvkFileName, pvkPassword);
			return new SSLFTPCertificate(cert, cerFileName, null, pvkFileName, pvkPassword);
		}

		///<summary>Creates a new <see cref="SSLFTPCertificate" /> using a certificate file encoded using PEM encoding and a private key file.</summary>
		///<param name="pemFileName">Full path of the file that contains the certificate file using PEM encoding.</param>
		///<param name="pvkFileName">Full path of the file that contains the certificate's private key.</param>
		///<param name="pvkPassword">The password used to encrypt/decrypt the private key.</param>
		///<returns>A  new <see cref="SSLFTPCertificate" />.</returns>
		///<exception cref="SSLFTPException">The specified files could not be accessed.</exception>
		///<exception cref="SSLFTPException">The PEM file does not contain a X.509 certificate encoded using DER encoding.</exception>
        ///<exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
		[Obsolete("Use CreateFromPEM and AssociatePrivateKey.")]
        [EditorBrowsable(EditorBrowsableState.Never)]
		public static SSLFTPCertificate CreateFromPEM_PVK(String pemFileName, String pvkFileName, String pvkPassword) {
			CertificateModel.CertificateChainElement cert;
			cert = CertificateModel.CertificateChainElement.FromPEMFormat(pemFileName);
			cert.AssociatePrivateKeyFile(pvkFileName, pvkPassword);
			return new SSLFTPCertificate(cert, pemFileName, null, pvkFileName, pvkPassword);
		}

		/// <summary>
		/// Creates a new <see cref="SSLFTPCertificate" /> using a certificate file encoded using PKCS#12 encoding and a private key file.
		/// </summary>
		/// <param name="pfxFileName">Full path of the file that contains the certificate file using PKCS12 encoding.</param>
		/// <param name="pfxPassword">The password used to encrypt/decrypt the PFX file.  May be <code>null</code>.</param>
		/// <param name="pvkFileName">Full path of the file that contains the certificate's private key.</param>
		/// <param name="pvkPassword">The password used to encrypt/decrypt the private key.</param>
		/// <returns>A  new <see cref="SSLFTPCertificate" />.</returns>
		/// <exception cref="SSLFTPException">
		/// The CER file does not contain a X.509 certificate encoded using PKCS12 encoding.
		/// </exception>
        ///<exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
		[Obsolete("Use CreateFromPFX and AssociatePrivateKey.")]
        [EditorBrowsable(EditorBrowsableState.Never)]
        public static SSLFTPCertificate CreateFromPFX_PVK(String pfxFileName, 
			String pfxPassword, String pvkFileName, String pvkPassword) {
			CertificateModel.CertificateChainElement cert;
			cert = CertificateModel.CertificateChainElement.FromPFX(pfxFileName, pfxPassword);
			// A null pvkPassword skips key association entirely, even when pvkFileName is given.
			// The file name and null password are still stored and reported by KeyFile and
			// KeyFilePassword.
			if (pvkPassword != null) cert.AssociatePrivateKeyFile(pvkFileName, pvkPassword);
			return new SSLFTPCertificate(cert, pfxFileName, pfxPassword, pvkFileName, pvkPassword);
		}

		///<summary>Creates a new <see cref="SSLFTPCertificate" /> using a certificate file in any of the supported formats.</summary>
		///<param name="fileName">The certificate file to open.</param>
		///<returns>A  new <see cref="SSLFTPCertificate" />.</returns>
        ///<exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
        public static SSLFTPCertificate CreateFromFile(String fileName) {
			return CreateFromFile(fileName, null);
		}

		///<summary>Creates a new <see cref="SSLFTPCertificate" /> using a certificate file in any of the supported formats and a password for use with PKCS12 formats.</summary>
		///<param name="fileName">The certificate file to open.</param>
		///<param name="password">The password for a PKCS12 file.  May be <code>null</code>.</param>
		///<returns>A  new <see cref="SSLFTPCertificate" />.</returns>
        ///<exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
        public static SSLFTPCertificate CreateFromFile(String fileName, String password) {
			// Formats are tried in a fixed order, PEM first, then CER, then PFX, and the first
			// that loads wins. Failures of the first two are logged at debug level and swallowed.
			// Only a PFX failure ends the method, so a file in none of the formats is reported as
			// an unrecognized type, and the individual reasons appear only in the log.
			try {
				return CreateFromPEM(fileName);
			} catch (Exception e) {
				Log.Debug("Attempt to load file {0} in PEM format was unsuccessful: {1}",fileName, e.Message);
			}
			try {
				return CreateFromCER(fileName);
			} catch (Exception e) {
				Log.Debug("Attempt to load file {0} in CER format was unsuccessful: {1}",fileName, e.Message);
			}			
			try {
				// The PFX attempt passes exportable as true, unlike CreateFromPFX(String, String),
				// which passes false. The password is only used here, since the PEM and CER
				// readers take none.
				return CreateFromPFX(fileName, password, true);
			} catch (Exception e) {
				Log.Debug("Attempt to load file {0} in PFX format was unsuccessful: {1}",fileName, e.Message);
				throw new SSLFTPException("Unrecognized file-type: " + fileName);
			}
		}

		///<summary>Creates a new <see cref="SSLFTPCertificate" /> using a certificate file encoded using DER encoding.</summary>
		///<param name="cerFileName">Full path of the file that contains the certificate file using DER encoding.</param>
		///<returns>A  new <see cref="SSLFTPCertificate" />.</returns>
		///<exception cref="SSLFTPException">The specified file could not be accessed.</exception>
		///<exception cref="SSLFTPException">The file does not contain a X.509 certificate encoded using DER encoding.</exception>
        ///<exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
        public static SSLFTPCertificate CreateFromCER(String cerFileName) {
			// No password is stored for CER and PEM files, so CertFilePassword is null for them.
			return new SSLFTPCertificate(CertificateModel.CertificateChainElement.FromCERFormat(cerFileName), cerFileName, null, null, null);
		}

		///<summary>Creates a new <see cref="SSLFTPCertificate" /> using a certificate file encoded using PEM encoding.</summary>
		///<param name="pemFileName">Full path of the file that contains the certificate file using PEM encoding.</param>
		///<returns>A  new <see cref="SSLFTPCertificate" />.</returns>
		///<exception cref="SSLFTPException">The specified file could not be accessed.</exception>
		///<exception cref="SSLFTPException">The PEM file does not contain a X.509 certificate encoded using DER encoding.</exception>
        ///<exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
        public static SSLFTPCertificate CreateFromPEM(String pemFileName) {
			return new SSLFTPCertificate(CertificateModel.CertificateChainElement.FromPEMFormat(pemFileName), pemFileName, null, null, null);
		}

		/// <summary>
		/// Creates a new <see cref="SSLFTPCertificate" /> using a certificate file encoded using PKCS#12 encoding.
		/// </summary>
		/// <param name="pfxFileName">Full path of the file that contains the certificate file using PKCS12 encoding.</param>
		/// <param name="pfxPassword">The password used to encrypt/decrypt the PFX file.  May be <code>null</code>.</param>
		/// <returns>A  new <see cref="SSLFTPCertificate" />.</returns>
		/// <exception cref="SSLFTPException">
		/// The CER file does not contain a X.509 certificate encoded using PKCS12 encoding.
		/// </exception>
        ///<exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
        public static SSLFTPCertificate CreateFromPFX(String pfxFileName, String pfxPassword) {
			// Private keys loaded through this overload are not exportable; CreateFromFile and the
			// byte-array overload pass true instead.
			return CreateFromPFX(pfxFileName, pfxPassword, false);
		}

        ///<summary>Creates a new <see cref="SSLFTPCertificate" /> using a certificate file encoded using PKCS#12 encoding.</summary>
        ///<param name="pfxFileName">Full path of the file that contains the certificate file using PKCS12 encoding.</param>
        ///<param name="pfxPassword">The password used to encrypt/decrypt the PFX file.  May be <code>null</code>.</param>
        ///<param name="exportable">Whether the private key may be exported.</param>
        ///<returns>A  new <see cref="SSLFTPCertificate" />.</returns>
        ///<exception cref="SSLFTPException">The PFX file does not contain a X.509 certificate encoded using DER a PKCS#12 encoding.</exception>
        ///<exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>

        public static SSLFTPCertificate CreateFromPFX(String pfxFileName, String pfxPassword, bool exportable) {
			return new SSLFTPCertificate(CertificateModel.CertificateChainElement.FromPFX(pfxFileName, pfxPassword, exportable), pfxFileName, pfxPassword, null, null);
		}

		/// <summary>
		/// Creates a new <see cref="SSLFTPCertificate" /> using a certificate contained in an array of bytes 
		/// encoded using PKCS#12 encoding.
		/// </summary>
		/// <param name="pfxBuffer">An array of bytes that contains the certificate using PKCS#12 encoding.</param>
		/// <param name="pfxPassword">The password used to encrypt/decrypt the certificate.</param>
		/// <returns>A  new <see cref="SSLFTPCertificate" />.</returns>
		/// <exception cref="SSLFTPException">The PFX file does not contain a X.509 certificate encoded using DER a PKCS#12 encoding.</exception>
        ///<exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
		public static SSLFTPCertificate CreateFromPFX(byte[] pfxBuffer, String pfxPassword) {
			// Keys loaded from a buffer are always marked exportable. There is no file name, so
			// CertFile returns null.
			return new SSLFTPCertificate(CertificateModel.CertificateChainElement.FromPFX(pfxBuffer, pfxPassword, true), (String) null, pfxPassword, null, null);
		}

		/// <summary>
		/// Creates a new <see cref="SSLFTPCertificate" /> from a certificate contained in an array of bytes 
		/// encoded using PKCS#12 encoding.
		/// </summary>
		/// <param name="pkcs12Buffer">An array of bytes that contains the certificate using PKCS#12 encoding.</param>
		/// <param name="pkcs12Password">The password used to encrypt/decrypt the certificate.</param>
		/// <returns>A  new <see cref="SSLFTPCertificate" />.</returns>
		/// <exception cref="CryptographicException">The buffer does not contain a X.509 certificate encoded using PKCS#12 encoding.</exception>
        ///<exception cref="CryptographicException">If a Cryptographic error occurs.</exception>
		public static SSLFTPCertificate CreateFromPKCS12(byte[] pkcs12Buffer, String pkcs12Password) {
			// Unlike the other creators, this one parses with the framework's X509Certificate2. A
			// bad buffer or password therefore surfaces as CryptographicException rather than
			// SSLFTPException. The wrapped element is built from the framework certificate's
			// handle.
			X509Certificate2 cert = new X509Certificate2(pkcs12Buffer, pkcs12Password);
			return new SSLFTPCertificate(new CertificateModel.CertificateChainElement(cert.Handle, true), 
				(String) null, pkcs12Password, null, null);
		}

		/// <summary>
		/// Uses the private key stored in the specified <paramref name="pvkFileName"/> file to 
		/// to encode the certificate.
		/// </summary>
		/// <param name="pvkFileName">
		/// The file that contains the private key that was used to encode the certificate.
		/// The file must be encrypted with a password.</param>
		/// <param name="password">The password used to decrypt the private key file.</param>
		/// <exception cref="SSLFTPException">The private key could not be used to decrypt the certificate.</exception>
		/// <exception cref="SSLFTPException">The file could not be accessed.</exception>
		/// <exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
        public void AssociatePrivateKey(String pvkFileName, String password) {
			AssociatePrivateKey(pvkFileName, password, false);
		}

		/// <summary>
		/// Uses the private keying material stored in the specified <paramref name="pvkFileName"/> file to 
		/// to encode the certificate.
		/// </summary>
		/// <param name="pvkFileName">
		/// The file that contains the private key that was used to encode the certificate.
		/// The file must be encrypted with a password.</param>
		/// <param name="password">The password used to decrypt the private key file.</param>
		/// <param name="exportable">Specifies whether the private key may be exported.</param>
		/// <exception cref="SSLFTPException">The private key could not be used to decrypt the certificate.</exception>
		/// <exception cref="SSLFTPException">The file could not be accessed.</exception>
        /// <exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
        public void AssociatePrivateKey(String pvkFileName, String password, bool exportable) {
			// The file name and password are recorded only after the association succeeds. If it
			// throws, KeyFile and KeyFilePassword keep their previous values.
			cert.AssociatePrivateKeyFile(pvkFileName, password, exportable);
			privateKeyFileName = pvkFileName;
			privateKeyFilePassword = password;
		}

		/// <summary>Writes this certificate to a file in CER format.</summary>
		/// <param name="cerFilePath">The path to the file that will contain the certificate.</param>
		/// <exception cref="SSLFTPException">If the file could not be accessed or created.</exception>
		public void WriteToCER(string cerFilePath) {
			cert.ExportCertificate(cerFilePath);
		}

		/// <summary>Writes this certificate to a file in PEM format.</summary>
		/// <param name="pemFilePath">The path to the file that will contain the certificate.</param>
		/// <exception cref="SSLFTPException">If the file could not be accessed or created.</exception>
		public void WriteToPEM(string pemFilePath) {
			// The PEM bytes are produced before the file is created, so a conversion failure
			// leaves an existing file at the path untouched. File.Create then truncates any
			// existing file.
			byte[] pem = cert.ToPEMFormat();
			FileStream pemOut = File.Create(pemFilePath);
			pemOut.Write( pem, 0, pem.Length );
			pemOut.Close();
		}

		/// <summary>Writes this certificate to a file in PFX format.</summary>
		/// <param name="pfxFilePath">The path to the file that will contain the certificate.</param>
		/// <param name="password">The password used to encrypt the PFX file.</param>
		/// <param name="withPrivateKeys">Whether to include private keys.</param>
		/// <exception cref="SSLFTPException">If the file could not be accessed or created.</exception>
		public void WriteToPFX(string pfxFilePath, string password, bool withPrivateKeys) {
			cert.ToPFXFormat(pfxFilePath, password, withPrivateKeys, false);
		}

		/// <summary>Converts the DER encoding of a this certificate to a base-64 encoded string.</summary>
        ///<returns>A string.</returns>
		public string GetBase64String() {
			return cert.GetBase64String();
		}

		///<summary>Converts the DER encoding of this certificate to an <see cref="X509Certificate" />.</summary>
		///<returns>An <see cref="X509Certificate" />.</returns>
		///<exception cref="SSLFTPException">The X.509 certificate is invalid.</exception>
		public X509Certificate GetX509() {
			return cert.ToX509Certificate();
		}

		///<summary>Converts the DER encoding of the given certificate to an array of bytes using PKCS#12 format.</summary>
		///<param name="password">The password used to encrypt the PKCS#12 buffer.</param>
		///<param name="withPrivateKeys">Specifies whether the certificate's private key should be included in the buffer.</param>
		///<returns>A byte array.</returns>
		/// <exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
		public byte[] GetPFXBuffer(String password, bool withPrivateKeys) {
			return cert.ToPFXFormat(password, withPrivateKeys, false);
		}
		/// <summary>
		/// Converts this certificate and key material to an array of bytes using PKCS#12 format.
		/// </summary>
		/// <param name="password">The password used to encrypt the PKCS#12 buffer.</param>
		/// <returns>A byte array.</returns>
		/// <exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
		public byte[] GetPKCS12Buffer (String password)
		{
			// This goes through the framework's own PKCS#12 export rather than the wrapped
			// element's PFX writer that GetPFXBuffer uses.
			X509Certificate2 cert2 = new X509Certificate2( cert.ToX509Certificate() );
			return cert2.Export( X509ContentType.Pfx, password );
		}

		///<summary>
		/// Launches the certificate manager configuration.
		///</summary>
		public static void ShowCertificateManager() {
			// Form.ActiveForm is null when no form of this application is active.
			ShowCertificateManager(null, System.Windows.Forms.Form.ActiveForm, true);
		}

		///<summary>
		/// Launches the certificate manager configuration.
		///</summary>
		///<param name="title">The title of the certificate manager window.</param>
		public static void ShowCertificateManager(String title) {
			ShowCertificateManager(title, System.Windows.Forms.Form.ActiveForm, true);
		}

		///<summary>
		/// Launches the certificate manager configuration.
		///</summary>
		///<param name="title">The title of the certificate manager window.</param>
		///<param name="parent">The parent object.</param>
		public static void ShowCertificateManager(String title, IWin32Window parent) {
			ShowCertificateManager(title, parent, true);
		}
		///<summary>
		/// Launches the certificate manager configuration.
		///</summary>
		///<param name="title">The title of the certificate manager window.</param>
		///<param name="parent">The parent object.</param>
		///<param name="modal">Specifies whether to show the dialog modally.</param>
		///<returns>The CertForm that was created.</returns>
		public static Form ShowCertificateManager(String title, IWin32Window parent, bool modal) {
			// In modal mode the form is returned only after the dialog closes. In modeless mode
			// Show is called without the parent, so the window has no owner and the method returns
			// at once.
			CertForm certForm = new CertForm();
			if (title != null) certForm.Text = title;
			if (modal) {
				certForm.ShowDialog(parent);
			} else {
				certForm.Show();
			}
			return certForm;
		}

		///<summary>Prompts the user for a certificate.</summary>
		///<param name="promptForPrivateKey">Whether to display prompt for private key.</param>
        ///<returns>A certificate.</returns>
        public static SSLFTPCertificate PromptForCertificate(bool promptForPrivateKey) {
			return CertificateUI.CertificateFileEditor.ShowCertificateDialog(Form.ActiveForm, promptForPrivateKey);
		}

		///<summary>Prompts the user for a certificate.</summary>
		///<param name="parent">The parent of the dialog.</param>
		///<param name="promptForPrivateKey">Whether to display prompt for private key.</param>
        ///<returns>A certificate.</returns>
        public static SSLFTPCertificate PromptForCertificate(Form parent, bool promptForPrivateKey) {
			return CertificateUI.CertificateFileEditor.ShowCertificateDialog(parent, promptForPrivateKey);
		}

		///<summary>Prompts the user for a certificate.</summary>
		///<param name="parent">The parent of the dialog.</param>
		///<param name="dialogTitle">The title of the dialog.  May be <code>null</code>.</param>
		///<param name="promptForPrivateKey">Whether to display prompt for private key.</param>
        ///<returns>A certificate.</returns>
        public static SSLFTPCertificate PromptForCertificate(Form parent, string dialogTitle, bool promptForPrivateKey) {
			return CertificateUI.CertificateFileEditor.ShowCertificateDialogWithTitle(parent, dialogTitle, promptForPrivateKey);
		}
		
		///<summary>Imports a certificate to the operating system certificate store.</summary>
		///<param name="certificate">The certficate.</param>
		///<param name="location">The store location.</param>
		///<param name="name">The store name.</param>
        ///<exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
        public static void ImportIntoStore(SSLFTPCertificate certificate, SSLFTPStoreLocation location, 
			SSLFTPStoreName name) {
			try {
				CertificateStore store = OpenStore(location, name);
				store.Import(certificate.cert);
			} catch (SSLFTPException) {
				throw;
			} catch (Exception e) {
				throw new SSLFTPException(e.Message);
			}
		}

		/// <summary>Imports a certificate to the local machine's Trusted Root CA certificate store.</summary>
		/// <param name="certificate">The certificate.</param>
        /// <exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
        public static void ImportCACertificate(SSLFTPCertificate certificate) {
			ImportIntoStore(certificate, SSLFTPStoreLocation.LocalMachine,
				SSLFTPStoreName.TrustedRootCAs);
		}

		/// <summary>Returns the certificates that are included in a certificate store.</summary>
		/// <param name="location">The store location.</param>
		/// <param name="name">The store name.</param>
        /// <returns>An array of certificates.</returns>
        public static SSLFTPCertificate[] GetCertificates(SSLFTPStoreLocation location, 
			SSLFTPStoreName name) {
			// The store is disposed once the list is built. An empty store yields an empty array
			// rather than null.
			using (CertificateStore store = OpenStore(location, name)) {
				ArrayList sslRet = new ArrayList();
				foreach (CertificateModel.CertificateChainElement cert in store.GetCertificates()) {
					sslRet.Add(new SSLFTPCertificate(cert));
				}
				return (SSLFTPCertificate[]) sslRet.ToArray(typeof(SSLFTPCertificate));
			}
		}

		/// <summary>Returns the certificates that are included in the local machine's Trusted Root CA certificate store.</summary>
        /// <returns>Certificates in the local machine's Trusted Root CA certificate store.</returns>
		public static SSLFTPCertificate[] GetCACertificates() {
			return GetCertificates(SSLFTPStoreLocation.LocalMachine, SSLFTPStoreName.TrustedRootCAs);
		}

		/// <summary>Removes a certificate from a certificate store.</summary>
		/// <param name="certificate">The certificate.</param>
		/// <param name="location">The store location.</param>
		/// <param name="name">The store name.</param>
		public static void RemoveFromStore(SSLFTPCertificate certificate, SSLFTPStoreLocation location, 
			SSLFTPStoreName name) {
			CertificateStore store = null;
			try {
				store = OpenStore(location, name);
				store.Remove(certificate.cert);
			} catch (Exception e) {
				throw new SSLFTPException(e.Message);
			}
		}

		/// <summary>
		/// Removes a certificate from the local machine's Trusted Root CA certificate store.
		/// </summary>
		/// <param name="certificate">The certificate.</param>
		/// <exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
        public static void RemoveCACertificate(SSLFTPCertificate certificate) {
			RemoveFromStore(certificate, SSLFTPStoreLocation.LocalMachine, 
				SSLFTPStoreName.TrustedRootCAs);
		}

		#endregion

		#region Properties


		///<summary>Returns the name of the subject to whom this certificate was issued.</summary>
		///<exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
        public string Name {
			get {
                return cert.GetNameInfo();
            }
		}
		///<summary>Gets the name of the authority who issued this certificate.</summary>
		///<exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
        public string IssuerName {
			
			get {
				return cert.GetIssuerNameInfo();
			}
		}
		///<summary>Returns the distinguished name of the subject to whom this certificate was issued.</summary>
		///<exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
        [TypeConverter(typeof(ExpandableObjectConverter))] 
		public SSLFTPDistinguishedName SubjectName {
			get {
				return new SSLFTPDistinguishedName(cert.GetSubject());
			}
		}

		///<summary>Returns the serial number of this certificate.</summary>
		///<exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
        [Browsable(false)]
		public byte[] SerialNumber {
			get {
				return cert.GetSerialNumber();
			}
		}
		///<summary>Returns the serial number of this certificate.</summary>
		///<exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
        [Browsable(false)]
		public string SerialNumberString {
			get {
				return cert.GetSerialNumberString();
			}
		}

		///<summary>Returns the effective date of this certificate.</summary>
		///<exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
        public DateTime EffectiveDate {
			get {
				return cert.GetEffectiveDate();
			}
		}

		///<summary>Returns the expiration date of this certificate.</summary>
		///<exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
        public DateTime ExpirationDate {
			get {
				return cert.GetExpirationDate();
			}
		}

		///<summary>Returns the public key associated with this certificate.</summary>
		///<exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
        [Browsable(false)]
		public RSA PublicKey {
			get {
				return cert.GetPublicKey();
			}
		}

		///<summary>Returns the private key associated with this certificate.</summary>
		///<exception cref="SSLFTPException">if the private key is not exportable.</exception>
		///<exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
        [Browsable(false)]
		public RSA PrivateKey {
			get {
				return cert.GetPrivateKey();
			}
		}

		///<summary>Returns the object identifier (OID) of the key algroithm associated with this certificate.</summary>
		///<exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
        [Browsable(false)]
		public string KeyAlgorithm {
			get {
				return cert.GetKeyAlgorithm();
			}
		}
		///<summary>Returns the key algorithm parameters associated with this certificate.</summary>
		///<exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
        [Browsable(false)]
		public byte[] KeyAlgorithmParameters {
			get {
				return cert.GetKeyAlgorithmParameters();
			}
		}
		///<summary>Returns the key algorithm parameters associated with this certificate.</summary>
		///<exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
        [Browsable(false)]
		public string KeyAlgorithmParametersString {
			get {
				return cert.GetKeyAlgorithmParametersString();
			}
		}

		///<summary>Returns the extensions associated with this certificate.</summary>
		///<exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
        [Browsable(false)]
        public SSLFTPExtension[] Extensions {
			get {
				// Built once on first access and cached. Later calls return the same array, so
				// changes a caller makes to it are seen by every other caller.
				if (extensions == null) {
					CertificateExtension[] ret = cert.GetExtensions();
					extensions = new SSLFTPExtension[ret.Length];
					for (int i=0; i<ret.Length; i++) {
						extensions[i] = new SSLFTPExtension(ret[i]);
					}
				}
				return extensions;
			}
		}

		/// <summary>Returns the certificate chain.</summary>
		///<exception cref="SSLFTPException">If a Cryptographic error occurs.</exception>
        public SSLFTPCertificate[] Chain {
			get {
				// Cached the same way as Extensions. Each element is wrapped with the one-argument
				// constructor, so chain members carry no file names or passwords, and each is a
				// separate object with its own finalizer.
				if (chain == null) {
					CertificateModel.CertificateChainElement[] ret = cert.GetCertificateChain().GetChain();
					chain = new SSLFTPCertificate[ret.Length];
					for (int i=0; i<ret.Length; i++) {
						chain[i] = new SSLFTPCertificate(ret[i]);
					}
				}
				return chain;
			}
		}

		/// <summary>Returns the underlying certificate</summary>
		/// <returns>The underlying certificate</returns>
		internal CertificateModel.CertificateChainElement GetNativeCertificate() {
			return cert;
		}

		/// <summary>Returns the file name for the cert file.</summary>
        /// <returns>The full path and file name for the cert file.</returns>
        public string CertFile {
			// Null when the certificate was created from a buffer, a store or a chain.
			get {
				return certificateFileName;
			}
		}

		/// <summary>Returns the password for the cert file.</summary>
        /// <returns>The password the cert file.</returns>
        [Browsable(false)]
        public string CertFilePassword {
			get {
				return certificateFilePassword;
			}
		}

		/// <summary>Returns the file name for the key file.</summary>
        /// <returns>The file name for the key file.</returns>
        public string KeyFile {
			get {
				return privateKeyFileName;
			}
		}

		/// <summary>Returns the password for the key file.</summary>
        /// <returns>The password for the key file.</returns>
        [Browsable(false)]
        public string KeyFilePassword {
			get {
				return privateKeyFilePassword;
			}
		}
		#endregion

		#region Internal Static Methods

		/// <summary>
		/// Both conversions throw SSLFTPException for a value outside their switch. An unknown
		/// location or name therefore fails before any store is opened.
		/// </summary>
		internal static CertificateStore OpenStore(SSLFTPStoreLocation location, SSLFTPStoreName name) {
			return new CertificateStore(ToNativeStoreLocation(location), ToStoreNameString(name));
		}

		/// <summary>
		/// Mirrors ToNativeStoreLocation. A location added to one mapping must be added to the
		/// other, or conversion in that direction throws.
		/// </summary>
		internal static SSLFTPStoreLocation FromNativeStoreLocation(StoreLocation location) {
			switch (location) {
				case StoreLocation.LocalMachine: 
					return SSLFTPStoreLocation.LocalMachine;
				case StoreLocation.LocalMachineEnterprise:
					return SSLFTPStoreLocation.LocalMachineEnterprise;
				case StoreLocation.LocalMachineGroupPolicy:
					return SSLFTPStoreLocation.LocalMachineGroupPolicy;
				case StoreLocation.Services: 
					return SSLFTPStoreLocation.Services;
				case StoreLocation.Users: 
					return SSLFTPStoreLocation.Users;
				case StoreLocation.CurrentUser: 
					return SSLFTPStoreLocation.CurrentUser;
				case StoreLocation.CurrentUserGroupPolicy:
					return SSLFTPStoreLocation.CurrentUserGroupPolicy;
			}		
			throw new SSLFTPException("Unknown StoreLocation " + location.ToString());
		}
		internal static StoreLocation ToNativeStoreLocation(SSLFTPStoreLocation location) {
			switch (location) {
				case SSLFTPStoreLocation.LocalMachine: 
					return StoreLocation.LocalMachine;
				case SSLFTPStoreLocation.LocalMachineEnterprise: 
					return StoreLocation.LocalMachineEnterprise;
				case SSLFTPStoreLocation.LocalMachineGroupPolicy: 
					return StoreLocation.LocalMachineGroupPolicy;
				case SSLFTPStoreLocation.Services: 
					return StoreLocation.Services;
				case SSLFTPStoreLocation.Users: 
					return StoreLocation.Users;
				case SSLFTPStoreLocation.CurrentUser: 
					return StoreLocation.CurrentUser;
				case SSLFTPStoreLocation.CurrentUserGroupPolicy: 
					return StoreLocation.CurrentUserGroupPolicy;
			}		
			throw new SSLFTPException("Unknown StoreLocation " + location.ToString());
		}

		/// <summary>
		/// Inverse of ToStoreNameString over the same four Windows system store names. Matching
		/// ignores case, and a null name throws NullReferenceException before the switch is
		/// reached.
		/// </summary>
		internal static SSLFTPStoreName ParseStoreName(string shortName) {
			switch (shortName.ToUpper()) {
				case "ROOT": 
					return SSLFTPStoreName.TrustedRootCAs;
				case "CA":
					return SSLFTPStoreName.IntermediateCAs;
				case "MY":
					// "MY" is the Windows personal store, which this enum calls CurrentUser.
					return SSLFTPStoreName.CurrentUser;
				case "SPC":
					return SSLFTPStoreName.SoftwarePublishers;
			}		
			throw new SSLFTPException("Unknown store name " + shortName);
		}

		/// <summary>
		/// A name added here needs the matching case in ParseStoreName for a round trip to work.
		/// </summary>
		internal static string ToStoreNameString(SSLFTPStoreName name) {
			switch (name) {
				case SSLFTPStoreName.TrustedRootCAs: 
					return "ROOT";
				case SSLFTPStoreName.IntermediateCAs:
					return "CA";
				case SSLFTPStoreName.CurrentUser:
					return "MY";
				case SSLFTPStoreName.SoftwarePublishers:
					return "SPC";
			}		
			throw new SSLFTPException("Unknown store name " + name.ToString());
		}
		#endregion

		#region Instance Methods

		/// <summary>
		/// The finalizer and Dispose both release the wrapped element and clear the field, so
		/// releasing twice does nothing more. After either has run, every member that calls into
		/// cert throws NullReferenceException, since the field is null.
		/// </summary>
		~SSLFTPCertificate() {
			if (cert != null) 
				cert.Dispose();
			cert = null;
		}

		/// <summary>
		/// Releases all resources used by the <see cref="SSLFTPCertificate" />.
		/// </summary>
        public void Dispose() {		
			if (cert != null) 
				cert.Dispose();
			cert = null;
			// SuppressFinalize runs only after the element is released. Any exception it raises is
			// ignored, so Dispose does not throw from this step.
			try {
				GC.SuppressFinalize(this);
			} catch {}
		}

		/// <summary>
		/// Returns a <see cref="String" /> that represents the current <see cref="SSLFTPCertificate" />.
		/// </summary>
		/// <returns>A <see cref="String" /> that represents the current <see cref="SSLFTPCertificate" />.</returns>
		public override string ToString() {
			// Uses the Name property, not SubjectName.CommonName, so the bracketed text is
			// whatever the element's name lookup returns.
			return "CN=[" + Name + "]";
		}

		public string ToLongString(string separator) {
			StringBuilder sb = new StringBuilder();
			sb.AppendFormat("Name = {0}{1}", Name, separator);
			sb.AppendFormat("Issuer Name = {0}{1}", IssuerName, separator);
			sb.AppendFormat("Effective Date = {0}{1}", EffectiveDate.ToShortDateString(), separator);
			sb.AppendFormat("Expiration Date = {0}{1}", ExpirationDate.ToShortDateString(), separator);
			sb.AppendFormat("Serial Number = {0}{1}", SerialNumberString, separator);
			// The subject fields are optional in the output: if the subject cannot be read, the
			// exception is logged and the text built so far is returned. The fields above this
			// block are not guarded, so a failure there reaches the caller.
			try {
				SSLFTPDistinguishedName name = this.SubjectName;
				sb.AppendFormat("Common Name = {0}{1}", name.CommonName, separator);
				sb.AppendFormat("Country = {0}{1}", name.CountryName, separator);
				sb.AppendFormat("State = {0}{1}", name.StateOrProvinceName, separator);
				sb.AppendFormat("Locality = {0}{1}", name.LocalityName, separator);
				sb.AppendFormat("Street = {0}{1}", name.StreetAddress, separator);
				sb.AppendFormat("Organisation = {0}{1}", name.OrganizationName, separator);
				// The last entry has no trailing separator.
				sb.AppendFormat("Org. Unit = {0}", name.OrganizationalUnitName);			
			} catch (Exception) {
				Log.Debug("Subject not accessible");
			}	
			return sb.ToString();
		}

        /// <summary>
        /// Determines whether the specified <see cref="T:System.Object"/> is equal to 
        /// the current <see cref="T:System.Object"/>.
        /// </summary>
        /// <param name="obj">The <see cref="T:System.Object"/> to compare with the 
        /// current <see cref="T:System.Object"/>. </param>
        /// <returns>
        /// true if the specified <see cref="T:System.Object"/> is equal to the current 
        /// <see cref="T:System.Object"/>; otherwise, false.
        /// </returns>
		public override bool Equals(object obj) {
			if (obj == null) {
				return false;
			}
			if (this.GetType() != obj.GetType()) {
				return false;
			}
			SSLFTPCertificate other = (SSLFTPCertificate) obj;
			// Equality compares the text built by ToLongString with an empty separator. That text
			// holds the name, issuer, dates at day resolution, serial number and subject fields.
			// Key material and extensions take no part, so two objects holding the same
			// certificate data with different keys compare equal. If an object's subject cannot be
			// read, its text simply stops before the subject fields instead of throwing.
			String dn1 = this.ToLongString("");
			String dn2 = other.ToLongString("");
			return (dn1.Equals(dn2));
		}

		public override int GetHashCode() {
			// Only the serial number string is hashed; it is also one of the values Equals
			// compares.
			return this.SerialNumberString.GetHashCode();
		}
		#endregion

		private static Logger Log=Logger.GetLogger("SSLFTPCertificate");
    }

    /// <summary>
	/// Represents an X.500 Distinguished Name.
	/// </summary>
	public class SSLFTPDistinguishedName {

		internal SSLFTPDistinguishedName(EncodedDistinguishedName distinguishedName) {
			// Each attribute is keyed by its OID string. If an OID appears more than once, each
			// later value replaces the earlier one, so only the last is kept.
			entries = new Hashtable();
			for (int i=0; i<distinguishedName.GetCount(); i++) {
				entries[distinguishedName.GetItem(i).GetOidString()] = distinguishedName.GetItem(i).GetValue();
			}
		}

		#region Public Properties
		/// <summary>
		/// Gets the value of the Common Name (CN) for this Distinguished Name.
		/// </summary>
		public String CommonName {
			get {
				return this["2.5.4.3"];
			}
		}

		/// <summary>
		/// Gets the value of the Organization Name (O) for this Distinguished Name.
		/// </summary>
		public String OrganizationName {
			get {
				return this["2.5.4.10"];
			}
		}

		/// <summary>
		/// Gets the value of the Organizational Unit Name (OU) for this X.500 Distinguished Name.
		/// </summary>
		public String OrganizationalUnitName {
			get {
				return this["2.5.4.11"];
			}
		}

		/// <summary>
		/// Gets the value of the Street Address (S) for this Distinguished Name.
		/// </summary>
		public String StreetAddress {
			get {
				return this["2.5.4.9"];
			}
		}

		/// <summary>
		/// Gets the value of the Locality Name (L) for this Distinguished Name.
		/// </summary>
		public String LocalityName {
			get {
				return this["2.5.4.7"];
			}
		}

		/// <summary>
		/// Gets the value of the State or Province Name (ST) for this Distinguished Name.
		/// </summary>
		public String StateOrProvinceName {
			get {
				return this["2.5.4.8"];
			}
		}
		/// <summary>
		/// Gets the value of the Country name (C) for this Distinguished Name.
		/// </summary>
		public String CountryName {
			get {
				return this["2.5.4.6"];
			}
		}
		
		/// <summary>
		/// Gets an element from X.500 Distinguished Name.
		/// </summary>
		public String this[String oid] {				
			get {
				// An absent OID returns null, since Hashtable yields null for a missing key. Each
				// named property above can therefore be null.
				return (String) entries[oid];
			}
		}
		#endregion

		#region Public methods
		/// <summary>
		/// Returns a displayable string for this X.500 Distinguished Name.
		/// </summary>
		/// <returns>A string that represents the X.500 Distinguished Name.</returns>
		public override string ToString() {
			// Null when the name has no Common Name attribute.
			return CommonName;
		}
		#endregion

		private Hashtable entries;
    }

    /// <summary>
    /// Represents an X.509 extenions.
    /// </summary>
	public class SSLFTPExtension {

		internal SSLFTPExtension(CertificateExtension extension) {
			certificateExtension = extension;
		}

        /// <summary>
        /// Returns the OID of this extension.
        /// </summary>
        /// <returns>The OID.</returns>
        public string OID {
			get { return certificateExtension.OidString; }
		}

        /// <summary>
        /// Returns whether this extension is critical.
        /// </summary>
        /// <returns>True if it is critical; otherwise false.</returns>
        public bool IsCritical {
			get { return certificateExtension.IsCritical; }
		}

        /// <summary>
        /// Returns the value of the extension.
        /// </summary>
        /// <returns>The value of the extension.</returns>
        public byte[] Value {
			get { return certificateExtension.Value; }
		}

		private CertificateExtension certificateExtension;
	}
}
