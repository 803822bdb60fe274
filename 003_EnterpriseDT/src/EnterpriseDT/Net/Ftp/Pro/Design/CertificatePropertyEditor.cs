using System;
using System.IO;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Drawing.Design;
using EnterpriseDT.Net.Ssh.Tallelio.PKI;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Pro;
using EnterpriseDT.Net.Ftp.Pro.Utils;

namespace EnterpriseDT.Net.Ftp.Pro.Design
{
	/// <summary>
	/// Property editor used for selecting certificates (and private keys). Open 
	/// file dialog is displayed allowing you to browse for a file. You then specify
	/// the passwords for the certificate and/or private key.
	/// </summary>
	/// <include file="FTPDocs.xml" path="//Class[@name='CertificatePropertyEditor']/CompletedBy/*" />
	public class CertificatePropertyEditor : UITypeEditor
	{
        public override UITypeEditorEditStyle GetEditStyle (ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.Modal;
		}

        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value) 
		{
			// No parent form is given, and a private key is requested unless a PFX file is picked.
			ProFTPCertificate cert = PromptForCertificate(null, true);
			// Cancelling or any read failure keeps the current value.
			if(cert == null)
				return value;
			return cert;
		}

		/// <summary>
		/// Prompts the user to select a certificate file and private key. Handles
		/// password dialogs.
		/// </summary>
		/// <param name="parent">
		/// parent form. May be null.
		/// </param>
		/// <param name="promptForPrivateKey">
		/// Indicates whether to prompt for private key. Not prompting for private
		/// key means that only the public key will be read from the certificate.
		/// </param>
		/// <returns>
		/// The client certificate or null if the user cancelled. If
		/// promptForPrivateKey is true then this may only be partially set (if the
		/// user only selected a certificate). 
		/// </returns>
        public static ProFTPCertificate PromptForCertificate(Form parent, bool promptForPrivateKey)
		{
			// prompt for certificate file
			OpenFileDialog openDlg = new OpenFileDialog();
			openDlg.Title = "Choose a client certificate file";
			openDlg.Filter = "Certificate Files (*.cer,*.pem,*.pfx)|*.cer;*.pem;*.pfx";
			openDlg.DefaultExt = "cer";
			DialogResult result = openDlg.ShowDialog(parent);
			if(result != DialogResult.OK)
				return null;

			// check extensions
			string certFile = openDlg.FileName;
			// ToUpper makes the check case-insensitive. The filter alone does not stop a user
			// typing a name with another extension.
			if(!certFile.ToUpper().EndsWith(".CER") 
				&& !certFile.ToUpper().EndsWith(".PEM") 
				&& !certFile.ToUpper().EndsWith(".PFX"))
			{
				MessageBox.Show(parent, "Please select a file with one of the following extensions: cer, pem, pfx.",
					"Unrecognized Certificate File", MessageBoxButtons.OK, MessageBoxIcon.Warning);
				return null;
			}

			// prompt for password if required
			string certPassphrase  = null;
			// A PFX file carries its own private key, so the separate key file prompt is skipped.
			if(certFile.ToUpper().EndsWith(".PFX"))
			{
				PfxPasswordForm passwordDlg = new PfxPasswordForm();
				result = passwordDlg.ShowDialog(parent);
				// Cancelling the password prompt abandons the whole selection.
				if(result != DialogResult.OK)
					return null;
				certPassphrase = passwordDlg.Password;

				// no private key required
				promptForPrivateKey = false;
			}

			// read file 
			ProFTPCertificate clientCert = null;
			try 
			{
				if(certFile.ToUpper().EndsWith(".CER"))
				{
					clientCert = ProFTPCertificate.CreateFromCER(certFile);
				}
				else if(certFile.ToUpper().EndsWith(".PEM"))
				{
					clientCert = ProFTPCertificate.CreateFromPEM(certFile);
				}
				else if(certFile.ToUpper().EndsWith(".PFX"))
				{
					clientCert = ProFTPCertificate.CreateFromPFX(certFile, certPassphrase);
				}
				else
				{
					MessageBox.Show(parent,
						"Unknown certificate file extension (must be .CER, .PEM or .PFX)",
						"File Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
					return null;
				}
			} 
			catch(Exception)
			{
				MessageBox.Show(parent, "Could not read certificate file.", 
					"File Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
				return null;
			}

			// prompt for private key if required
			if(promptForPrivateKey)
			{
				// prompt for private key file
				openDlg.Title = "Choose a private key file";
				openDlg.Filter = "PVK Files (*.pvk)|*.pvk|All Files (*.*)|*.*";
				openDlg.DefaultExt = "pvk";
				result = openDlg.ShowDialog(parent);
				// Cancelling either key prompt returns null and discards the certificate already
				// read.
				if(result != DialogResult.OK)
					return null;

				// prompt for private key password
				PfxPasswordForm passwordDlg = new PfxPasswordForm();
				result = passwordDlg.ShowDialog(parent);
				if(result != DialogResult.OK)
					return null;
				string privateKeyPassphrase = passwordDlg.Password;
				string privateKeyFile = openDlg.FileName;

				// read private key
				try 
				{
					// clientCert is non-null here, since every path that fails to read the
					// certificate has already returned.
					clientCert.AssociatePrivateKey(privateKeyFile, privateKeyPassphrase);
				}
				catch(Exception)
				{
					MessageBox.Show(parent, "Could not read private key file." , 
						"File Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
					return null;
				}
			}
			return clientCert;
		}
	}

}
