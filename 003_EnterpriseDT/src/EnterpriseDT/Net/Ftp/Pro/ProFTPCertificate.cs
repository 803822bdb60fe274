using System;
using System.ComponentModel;
using System.Security.Cryptography;
using System.Collections;
using System.Windows.Forms;

using EnterpriseDT.Net.Ftp.Pro.Resources;
using EnterpriseDT.Mentalis.Security.Certificates;
using EnterpriseDT.Net.Ssh;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using Ssh = EnterpriseDT.Net.Ssh;
using CertificateManagement;

namespace EnterpriseDT.Net.Ftp.Pro
{
	/// <summary>
	/// Represents a certificate.
	/// </summary>
	public class ProFTPCertificate
	{
		/// <summary>
		/// Wrapped native certificate. Every property below reads through it, and the store methods
		/// pass it on as-is.
		/// </summary>
		private NativeCertificate certificate;
		/// <summary>
		/// Lazily built by Extensions and cached for the life of this instance. Null means not yet
		/// built.
		/// </summary>
		private Extension[] extensions;
		/// <summary>
		/// Lazily built by Chain and cached. Null means not yet built.
		/// </summary>
		private ProFTPCertificate[] chain;
		/// <summary>
		/// The file the certificate was loaded from. Null for certificates enumerated from a store
		/// or taken from a chain.
		/// </summary>
		private string certFile;
		private string certFilePassword;
		private string keyFile;
		private string keyFilePassword;

		/// <summary>
		/// Initializes a new instance of the <see cref="ProFTPCertificate" /> class.
		/// </summary>
		internal ProFTPCertificate(NativeCertificate certificate) : this(certificate, null, null, null, null)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="ProFTPCertificate" /> class.
		/// </summary>
		internal ProFTPCertificate(NativeCertificate certificate, string certFile, string certFilePassword, string keyFile, string keyFilePassword)
		{
			// Chain and extensions start null so their getters build them on first access.
			this.certificate = certificate;
			this.chain = null;
			this.extensions = null;
			this.certFile = certFile;
			this.certFilePassword = certFilePassword;
			this.keyFile = keyFile;
			this.keyFilePassword = keyFilePassword;
		}

		/// <summary>
		/// Creates a new certificate from the CER and PVK file specified.
		/// </summary>
		/// <param name="cerFileName">name of the CER (public key) file to import</param>
		/// <param name="pvkFileName">name of the PVK (private key) file to import</param>
		/// <param name="pvkPassword">password for the PVK (private key) file</param>
		/// <returns>The resulting Certificate</returns>
		[System.Obsolete("Use CreateFromCER and AssociatePrivateKey.")]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public static ProFTPCertificate CreateFromCER_PVK(string cerFileName, string pvkFileName, string pvkPassword)
		{
			NativeCertificate cert = NativeCertificate.CreateFromCER(cerFileName);
			// The private key is loaded before the wrapper is built. A failed load therefore
			// throws, and no half-populated certificate is returned.
			cert.LoadPrivateKeyFrom_PVK(pvkFileName, pvkPassword);
			// The CER file carries no password, so null is stored for it. The PVK password is kept
			// so it can be read back through KeyFilePassword.
			return new ProFTPCertificate(cert, cerFileName, null, pvkFileName, pvkPassword);
		}


		/// <summary>
		/// Creates a new certificate from the PEM and PVK file specified.
		/// </summary>
		/// <param name="pemFileName">name of the PEM (public key) file to import</param>
		/// <param name="pvkFileName">name of the PVK (private key) file to import</param>
		/// <param name="pvkPassword">password for the PVK (private key) file</param>
		/// <returns>The resulting Certificate</returns>
		[System.Obsolete("Use CreateFromPEM and AssociatePrivateKey.")]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public static ProFTPCertificate CreateFromPEM_PVK(string pemFileName, string pvkFileName, string pvkPassword)
		{
			NativeCertificate cert = NativeCertificate.CreateFromPEM(pemFileName);
			cert.LoadPrivateKeyFrom_PVK(pvkFileName, pvkPassword);
			return new ProFTPCertificate(cert, pemFileName, null, pvkFileName, pvkPassword);
		}

		/// <summary>
		/// Creates a new certificate from the PFX file specified.
		/// </summary>
		/// <param name="pfxFileName">name of the PFX file to import</param>
        /// <param name="pfxPassword">password for the PFX file</param>
		/// <param name="pvkFileName">name of the PVK (private key) file to import</param>		
		/// <param name="pvkPassword">password for the PVK (private key) file</param>
		/// <returns>The resulting Certificate</returns>
		[System.Obsolete("Use CreateFromPFX and AssociatePrivateKey.")]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public static ProFTPCertificate CreateFromPFX_PVK(string pfxFileName, string pfxPassword, string pvkFileName, string pvkPassword)
		{
			NativeCertificate cert = NativeCertificate.CreateFromPFX(pfxFileName, pfxPassword);
			// The private key is loaded only when a PVK password is given. A null password skips
			// loading, even if a file name is supplied, but the file name is still recorded.
			if (pvkPassword != null)
				cert.LoadPrivateKeyFrom_PVK(pvkFileName, pvkPassword);
			return new ProFTPCertificate(cert, pfxFileName, pfxPassword, pvkFileName, pvkPassword);
		}

		/// <summary>
		/// Creates a new certificate from the specified certificate file.
		/// </summary>
		/// <param name="cerFileName">name of the CER file to import</param>
		/// <returns>The resulting certificate</returns>
		public static ProFTPCertificate CreateFromCER(string cerFileName)
		{
			NativeCertificate cert = NativeCertificate.CreateFromCER(cerFileName);
			return new ProFTPCertificate(cert, cerFileName, null, null, null);
		}

		/// <summary>
		/// Creates a new certificate from the specified certificate file.
		/// </summary>
		/// <param name="pemFileName">name of the PEM file to import</param>
		/// <returns>The resulting certificate</returns>
		public static ProFTPCertificate CreateFromPEM(string pemFileName)
		{
			NativeCertificate cert = NativeCertificate.CreateFromPEM(pemFileName);
			return new ProFTPCertificate(cert, pemFileName, null, null, null);
		}

		/// <summary>
		/// Creates a new certificate from the specified certificate file.
		/// </summary>
		/// <param name="pfxFileName">name of the PFX file to import</param>
		/// <param name="pfxPassword">password for the PFX file</param>
		/// <returns>The resulting certificate</returns>
		public static ProFTPCertificate CreateFromPFX(string pfxFileName, string pfxPassword)
		{
			NativeCertificate cert = NativeCertificate.CreateFromPFX(pfxFileName, pfxPassword);
			return new ProFTPCertificate(cert, pfxFileName, pfxPassword, null, null);
		}

		/// <summary>
		/// Loads the X.509 certificate specified by the associated
		/// PVK private key file.
		/// </summary>
		public void AssociatePrivateKey(string pvkFileName, string password)
		{
			// The file and password fields are updated only after the load succeeds. If it throws,
			// they keep their previous values.
			certificate.LoadPrivateKeyFrom_PVK(pvkFileName, password);
			this.keyFile = pvkFileName;
			this.keyFilePassword = password;
		}

		/// <summary>
		/// Shows the Certificate Manager dialog box.
		/// </summary>
		public static void ShowCertificateManager()
		{
			// The active form can be null when the application has no focused form. The dialog is
			// then shown without an owner.
			ShowCertificateManager(null, Form.ActiveForm, true);
		}

		/// <summary>
		/// Shows the Certificate Manager dialog box, with the specified title bar caption.
		/// </summary>
		public static void ShowCertificateManager(string title)
		{
			ShowCertificateManager(title, Form.ActiveForm, true);
		}

		/// <summary>
		/// Shows the Certificate Manager dialog box, with the specified title bar caption, the specified owner window, and in a modal form.
		/// </summary>
		public static void ShowCertificateManager(string title, IWin32Window parent)
		{
			ShowCertificateManager(title, parent, true);
		}

		/// <summary>
		/// Shows the Certificate Manager dialog box, with the specified title bar caption and the specified owner window.
		/// </summary>
		public static Form ShowCertificateManager(string title, IWin32Window parent, bool modal)
		{
			// A new dialog is created on every call. In the non-modal case, the returned form is
			// the caller's to keep and close.
			CertificateForm dialog = new CertificateForm();
			if (title != null)
				dialog.Text = title;
			// Modal shows block until the dialog closes and honour the parent. Non-modal shows
			// ignore the parent entirely.
			if (modal)
				dialog.ShowDialog(parent);
			else
				dialog.Show();
			return dialog;
		}

		/// <summary>
		/// Shows the Certificate selector dialog box.
		/// </summary>
		/// <param name="promptForPrivateKey"><b>true</b> to request that the user enter
		/// the file for the private key as well as the public key certificate.</param>
		/// <returns>The selected certificate</returns>
		public static ProFTPCertificate PromptForCertificate(bool promptForPrivateKey)
		{
			return EnterpriseDT.Net.Ftp.Pro.Design.CertificatePropertyEditor.PromptForCertificate(Form.ActiveForm, promptForPrivateKey);
		}

		/// <summary>
		/// Shows the certificate selector dialog box.
		/// </summary>
		/// <param name="parent">The parent window of the dialog box.</param>
		/// <param name="promptForPrivateKey"><b>true</b> to request that the user enter
		/// the file for the private key as well as the public key certificate.</param>
		/// <returns>The selected certificate</returns>
		public static ProFTPCertificate PromptForCertificate(Form parent, bool promptForPrivateKey)
		{
			return EnterpriseDT.Net.Ftp.Pro.Design.CertificatePropertyEditor.PromptForCertificate(parent, promptForPrivateKey);
		}

		/// <summary>
		/// Imports the specified certificate into the certificate store.
		/// </summary>
		/// <param name="certificate">The certificate to import</param>
		/// <param name="location">The location of the certificate store</param>
		/// <param name="name">The name of the certificate store</param>
		public static void ImportIntoStore(ProFTPCertificate certificate, ProFTPStoreLocation location, ProFTPStoreName name)
		{
			// All failures surface as ProFTPException. Ones already of that type, such as unknown
			// store names from OpenStore, are rethrown unwrapped.
			try
			{
				CertificateStore store = OpenStore(location, name);
				store.Add(certificate.certificate);
			}
			catch (ProFTPException)
			{
				throw;
			}
			catch (Exception e)
			{
				// Only the message is carried over. The original exception type and stack are not
				// preserved.
				throw new ProFTPException(e.Message);
			}
		}

		/// <summary>
		/// Imports the specified certificate into the CA certificate store.
		/// </summary>
		/// <param name="certificate">The certificate to import</param>
		public static void ImportCACertificate(ProFTPCertificate certificate)
		{
			// Adds to the machine-wide trusted root store. This usually needs elevated rights, and
			// any failure comes back as ProFTPException.
			ImportIntoStore(certificate, ProFTPStoreLocation.LocalMachine, ProFTPStoreName.TrustedRootCAs);
		}

		/// <summary>
		/// Returns the certificates from the certificate store at the specified location.
		/// </summary>
		/// <param name="location">The location of the certificate store</param>
		/// <param name="name">The name of the certificate store</param>
		/// <returns>The array of certificates from the certificate store</returns>
		public static ProFTPCertificate [] GetCertificates(ProFTPStoreLocation location, ProFTPStoreName name)
		{
			// Unlike the import and remove methods, failures here are not wrapped and reach the
			// caller as whatever OpenStore or the store throws.
			CertificateStore store = OpenStore(location, name);
			ArrayList list = new ArrayList();
			foreach (NativeCertificate cert in store.GetCertificates())
			{
				// Store entries are wrapped without file or password details, so CertFile and
				// KeyFile are null for them.
				list.Add(new ProFTPCertificate(cert));
			}
			return (ProFTPCertificate [])list.ToArray(typeof(ProFTPCertificate));
		}

		/// <summary>
		/// Returns the CA certificates from the CA certificate store.
		/// </summary>
		/// <returns>The array of CA certificates in the CA certificate store</returns>
		public static ProFTPCertificate [] GetCACertificates()
		{
			return GetCertificates(ProFTPStoreLocation.LocalMachine, ProFTPStoreName.TrustedRootCAs);
		}

		/// <summary>
		/// Removes the specified certificate from the certificate store.
		/// </summary>
		/// <param name="certificate">The certificate to remove</param>
		/// <param name="location">The location of the certificate store</param>
		/// <param name="name">The name of the certificate store</param>
		public static void RemoveFromStore(ProFTPCertificate certificate, ProFTPStoreLocation location, ProFTPStoreName name)
		{
			try
			{
				CertificateStore store = OpenStore(location, name);
				store.Remove(certificate.certificate);
			}
			catch (Exception e)
			{
				// There is no separate ProFTPException clause here, so an existing ProFTPException
				// is wrapped again in a new one carrying the same message.
				throw new ProFTPException(e.Message);
			}
		}

		/// <summary>
		/// Removes the specified certificate from the certificate store.
		/// </summary>
		/// <param name="certificate">The certificate to remove</param>
		public static void RemoveCACertificate(ProFTPCertificate certificate)
		{
			RemoveFromStore(certificate, ProFTPStoreLocation.LocalMachine, ProFTPStoreName.TrustedRootCAs);
		}

		/// <summary>
		/// Gets the common name of this certificate.
		/// </summary>
		public String Name 
		{ 
			get { return certificate.GetCommonName(); }
		}

		/// <summary>
		/// Gets the common name of the issuer of this certificate.
		/// </summary>
		public String IssuerName 
		{ 
			get { return certificate.GetIssuerCommonName(); }
		}
		
		/// <summary>
		/// Gets the X.500 distinguished name of the subject.
		/// </summary>
		[TypeConverter(typeof(ExpandableObjectConverter))]
		public DistinguishedName SubjectName
		{
			// A new DistinguishedName is built on every read rather than cached.
			get { return new DistinguishedName(certificate.GetSubjectName()); }
		}

		/// <summary>
		/// Gets the serial number of the certificate.
		/// </summary>
		[Browsable(false)]
		public byte [] SerialNumber 
		{ 
			get { return certificate.GetSerialNumber(); }
		}

		/// <summary>
		/// Gets the serial number of the certificate.
		/// </summary>
		[Browsable(false)]
		public String SerialNumberString
		{ 
			get { return certificate.GetSerialNumberString(); }
		}

		/// <summary>
		/// Gets the date and time when the certificate begins to be valid.
		/// </summary>
		public DateTime EffectiveDate
		{ 
			get { return certificate.GetEffectiveDate(); }
		}

		/// <summary>
		/// Gets the date and time after which the certificate is no longer valid.
		/// </summary>
		public DateTime ExpirationDate
		{ 
			get { return certificate.GetExpirationDate(); }
		}

		/// <summary>
		/// Gets the public key in the certificate.
		/// </summary>
		[Browsable(false)]
		public System.Security.Cryptography.RSA PublicKey
		{ 
			get { return certificate.GetPublicKey(); }
		}

		/// <summary>
		/// Gets the private key in the certificate.
		/// </summary>
		[Browsable(false)]
		public System.Security.Cryptography.RSA PrivateKey
		{ 
			get { return certificate.GetPrivateKey(); }
		}

		/// <summary>
		/// Gets the public key encryption algorithm in the certificate.
		/// </summary>
		[Browsable(false)]
		public String KeyAlgorithm
		{ 
			get { return certificate.GetKeyAlgorithm(); }
		}

		/// <summary>
		/// Gets the public key encryption algorithm parameters in the certificate.
		/// </summary>
		[Browsable(false)]
		public byte [] KeyAlgorithmParameters
		{ 
			get { return certificate.GetKeyAlgorithmParameters(); }
		}

		/// <summary>
		/// Gets the public key encryption algorithm parameters in the certificate.
		/// </summary>
		[Browsable(false)]
		public String KeyAlgorithmParametersString
		{ 
			get { return certificate.GetKeyAlgorithmParametersString(); }
		}

		/// <summary>
		/// Gets the set of extensions contained in the certificate.
		/// </summary>
		[Browsable(false)]
		public Extension[] Extensions
		{
			get 
			{
				// Built only once. After that, the same array instance is returned, so changes a
				// caller makes to its elements are seen by later callers.
				if (extensions == null)
				{
					CertificateExtensionData [] exts = certificate.GetExtensions();
					// Sized from the native data, so a certificate with no extensions gives an
					// empty array, not null.
					extensions = new Extension[exts.Length];
					for (int i = 0 ; i < exts.Length ; i++)
					{
						extensions[i] = new Extension(exts[i]);
					}
				}
				return extensions;
			}
		}

		/// <summary>
		/// Gets the chain of certificates establishing the identity of this certificate.
		/// </summary>
		public ProFTPCertificate[] Chain
		{
			get 
			{
				if (chain == null)
				{
					// The chain is fetched from the native certificate on first access only. Later
					// changes to the stores are not reflected until a new wrapper is made.
					NativeCertificate[] certs = certificate.GetChain().GetCertificates();
					chain = new ProFTPCertificate[certs.Length];
					for (int i = 0 ; i < certs.Length ; i++)
					{
						// Chain members are wrapped without file details, like store entries.
						chain[i] = new ProFTPCertificate(certs[i]);
					}
				}
				return chain;
			}
		}

		internal NativeCertificate GetNativeCertificate()
		{
			return this.certificate;
		}

		/// <summary>
		/// Gets the file name of the certificate.
		/// </summary>
		public String CertFile
		{ 
			get { return certFile; }
		}

		/// <summary>
		/// Gets the password for the certificate file.
		/// </summary>
		[Browsable(false)]
		public String CertFilePassword
		{ 
			get { return certFilePassword; }
		}

		/// <summary>
		/// Gets the file name of the private key.
		/// </summary>
		public String KeyFile
		{ 
			get { return keyFile; }
		}

		/// <summary>
		/// Gets the password for the private key.
		/// </summary>
		[Browsable(false)]
		public String KeyFilePassword
		{ 
			get { return keyFilePassword; }
		}

		internal static CertificateStore OpenStore(ProFTPStoreLocation storeLocation, ProFTPStoreName storeName)
		{
			StoreLocation location = ToSystemStoreLocation(storeLocation);
			// Throws ProFTPException for a store name with no text mapping before any store is
			// opened.
			string name = GetStoreNameText(storeName);
			return new CertificateStore(location, name);
		}

		internal static ProFTPStoreLocation FromSystemStoreLocation(StoreLocation value)
		{
			// The cast is a no-op; the switch is on the value as passed in.
			StoreLocation l = (StoreLocation)value;
			switch (l)
			{
				case StoreLocation.LocalMachine:
					return ProFTPStoreLocation.LocalMachine;
				case StoreLocation.LocalMachineEnterprise:
					return ProFTPStoreLocation.LocalMachineEnterprise;
				case StoreLocation.LocalMachineGroupPolicy:
					return ProFTPStoreLocation.LocalMachineGroupPolicy;
				case StoreLocation.Services:
					return ProFTPStoreLocation.Services;
				case StoreLocation.Users:
					return ProFTPStoreLocation.Users;
				case StoreLocation.CurrentUser:
					return ProFTPStoreLocation.CurrentUser;
				case StoreLocation.CurrentUserGroupPolicy:
					return ProFTPStoreLocation.CurrentUserGroupPolicy;
			}
			// Reached for any value not covered above, including numeric values outside the enum's
			// defined members.
			throw new ProFTPException("Unknown StoreLocation " + value);
		}

		internal static StoreLocation ToSystemStoreLocation(ProFTPStoreLocation value)
		{
			ProFTPStoreLocation l = (ProFTPStoreLocation)value;
			switch (l)
			{
				case ProFTPStoreLocation.LocalMachine:
					return StoreLocation.LocalMachine;
				case ProFTPStoreLocation.LocalMachineEnterprise:
					return StoreLocation.LocalMachineEnterprise;
				case ProFTPStoreLocation.LocalMachineGroupPolicy:
					return StoreLocation.LocalMachineGroupPolicy;
				case ProFTPStoreLocation.Services:
					return StoreLocation.Services;
				case ProFTPStoreLocation.Users:
					return StoreLocation.Users;
				case ProFTPStoreLocation.CurrentUser:
					return StoreLocation.CurrentUser;
				case ProFTPStoreLocation.CurrentUserGroupPolicy:
					return StoreLocation.CurrentUserGroupPolicy;
			}
			throw new ProFTPException("Unknown StoreLocation " + value);
		}

		/// <summary>
		/// Inverse of GetStoreNameText. Matching ignores case through ToUpper, so "root" and "Root"
		/// are both accepted. A null argument throws NullReferenceException, not ProFTPException.
		/// </summary>
		internal static ProFTPStoreName ParseStoreName(string mentalisStore)
		{
			switch (mentalisStore.ToUpper())
			{
				case "ROOT":
					return ProFTPStoreName.TrustedRootCAs;
				case "CA":
					return ProFTPStoreName.IntermediateCAs;
				case "MY":
					return ProFTPStoreName.CurrentUser;
				case "SPC":
					return ProFTPStoreName.SoftwarePublishers;
				default:
					throw new ProFTPException("Unknown store name " + mentalisStore);
			}
		}

		/// <summary>
		/// These texts must stay in step with ParseStoreName so that a name round-trips. For
		/// example, TrustedRootCAs gives "ROOT" and "ROOT" gives back TrustedRootCAs.
		/// </summary>
		internal static string GetStoreNameText(ProFTPStoreName value)
		{
			switch (value)
			{
				case ProFTPStoreName.TrustedRootCAs:
					return "ROOT";
				case ProFTPStoreName.IntermediateCAs:
					return "CA";
				case ProFTPStoreName.CurrentUser:
					return "MY";
				case ProFTPStoreName.SoftwarePublishers:
					return "SPC";
				default:
					throw new ProFTPException("Unknown store name " + value);
			}
		}

		/// <summary>
		/// Gets the text representation of this certificate.
		/// </summary>
		public override String ToString()
		{
			// Uses the Name property, so for example a common name of Foo gives "CN=[Foo]".
			return "CN=[" + this.Name + "]";
		}
	}

	/// <summary>
	/// Represents a distinguished name containing information about the 
	/// owner or issuer of a certificate.
	/// </summary>
	/// <seealso cref="ProFTPCertificate" />
	public class DistinguishedName
	{
		/// <summary>
		/// Object identifiers of the X.500 attribute types, used as keys into the table below.
		/// </summary>
		private const string CN = "2.5.4.3";
		private const string O = "2.5.4.10";
		private const string OU = "2.5.4.11";
		private const string ST = "2.5.4.8";
		private const string L = "2.5.4.7";
		private const string C = "2.5.4.6";
		private const string SA = "2.5.4.9";

		/// <summary>
		/// Maps OID string to attribute value. Only one value is kept per OID.
		/// </summary>
		private Hashtable table;

		internal DistinguishedName(RawDistinguishedName distinguishedName)
		{
			this.table = new Hashtable();
			for (int i = 0 ; i < distinguishedName.GetCount() ; i++)
			{
				// If an OID occurs more than once in the name, the later item overwrites the
				// earlier one.
				table[distinguishedName.GetItem(i).Oid] = distinguishedName.GetItem(i).RawData;
			}
		}

		/// <summary>
		/// Gets the common name (CN) of the distinguished name.
		/// </summary>
		public string CommonName
		{
			get { return this[CN]; }
		}


		/// <summary>
		/// Gets the organization name (O) of the distinguished name.
		/// </summary>
		public string OrganizationName
		{
			get { return this[O]; }
		}

		/// <summary>
		/// Gets the organizational unit name (OU) of the distinguished name.
		/// </summary>
		public string OrganizationalUnitName
		{
			get { return this[OU]; }
		}

		/// <summary>
		/// Gets the street address (SA) of the distinguished name.
		/// </summary>
		public string StreetAddress
		{
			get { return this[SA]; }
		}

		/// <summary>
		/// Gets the locality name (L) of the distinguished name.
		/// </summary>
		public string LocalityName
		{
			get { return this[L]; }
		}

		/// <summary>
		/// Gets the state or province name (ST) of the distinguished name.
		/// </summary>
		public string StateOrProvinceName
		{
			get { return this[ST]; }
		}

		/// <summary>
		/// Gets the country name (C) of the distinguished name.
		/// </summary>
		public string CountryName
		{
			get { return this[C]; }
		}

		/// <summary>
		/// Gets the raw data associated with the specified object identifier.
		/// </summary>
		/// <param name="oid">The object identifier</param>
		/// <returns>The raw data associated with the specified object identifier.</returns>
		public string this[string oid]
		{
			// Returns null when the OID is absent. The cast assumes every stored value is a string
			// and will throw if it is not.
			get { return (string)table[oid]; }
		}
		
		/// <summary>
		/// Gets a text representation.
		/// </summary>
		public override string ToString()
		{
			// Can return null when the name has no CN attribute.
			return this.CommonName;
		}
	}
}
