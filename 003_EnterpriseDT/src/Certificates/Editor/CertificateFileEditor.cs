/*
 * Lets a user pick a client certificate from disk, either from a property grid or from a form.
 * EditValue calls ShowCertificateDialog, which opens a file dialog and checks the extension. For
 * .pfx files it asks for a password. It then loads the certificate and, when a private key is
 * still needed, asks for a .pvk key file and its password. Any cancel or load failure yields null,
 * which EditValue turns into the unchanged original value.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;
namespace Certificates.Editor
{
	internal class CertificateFileEditor : UITypeEditor
	{
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			// Modal style makes the property grid show a button that runs EditValue, rather than a
			// drop-down.
			return UITypeEditorEditStyle.Modal;
		}
		public override object EditValue(ITypeDescriptorContext context, IServiceProvider serviceProvider, object originalObject)
		{
			// No owner is passed, and a private key is always requested here. A null result
			// (cancel or error) keeps the old property value.
			EnterpriseDT.Net.Ftp.Ssl.SSLFTPCertificate certificate = ShowCertificateDialog(null, true);
			if (certificate == null)
			{
				return originalObject;
			}
			return certificate;
		}
		public static EnterpriseDT.Net.Ftp.Ssl.SSLFTPCertificate ShowCertificateDialog(Form owner, bool privateKeyNeeded)
		{
			OpenFileDialog openFileDialog = new OpenFileDialog();
			openFileDialog.Title = "Choose a client certificate file";
			openFileDialog.Filter = "Certificate Files (*.cer,*.pem,*.pfx)|*.cer;*.pem;*.pfx";
			openFileDialog.DefaultExt = "cer";
			if (openFileDialog.ShowDialog(owner) != DialogResult.OK)
			{
				return null;
			}
			string fileName = openFileDialog.FileName;
			// The file name is upper-cased, so the extension check is case-insensitive: "cert.Pem"
			// passes as .PEM.
			if (!fileName.ToUpper().EndsWith(".CER") && !fileName.ToUpper().EndsWith(".PEM") && !fileName.ToUpper().EndsWith(".PFX"))
			{
				MessageBox.Show(owner, "Please select a file with one of the following extensions: cer, pem, pfx.", "Unrecognized Certificate File", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return null;
			}
			string pfxPassword = null;
			if (fileName.ToUpper().EndsWith(".PFX"))
			{
				PasswordEntry.PasswordEntryForm passwordDialog = new PasswordEntry.PasswordEntryForm();
				passwordDialog.Text = "Please enter the password of the PFX File";
				if (passwordDialog.ShowDialog(owner) != DialogResult.OK)
				{
					return null;
				}
				pfxPassword = passwordDialog.GetPassword();
				// A PFX file is loaded with its password, so the separate PVK key step below is
				// skipped even if a key was requested.
				privateKeyNeeded = false;
			}
			EnterpriseDT.Net.Ftp.Ssl.SSLFTPCertificate certificate = null;
			try
			{
				if (fileName.ToUpper().EndsWith(".CER"))
				{
					certificate = EnterpriseDT.Net.Ftp.Ssl.SSLFTPCertificate.CreateFromCER(fileName);
				}
				else if (fileName.ToUpper().EndsWith(".PEM"))
				{
					certificate = EnterpriseDT.Net.Ftp.Ssl.SSLFTPCertificate.CreateFromPEM(fileName);
				}
				else
				{
					if (!fileName.ToUpper().EndsWith(".PFX"))
					{
						MessageBox.Show(owner, "Unknown certificate file extension (must be .CER, .PEM or .PFX)", "File Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
						return null;
					}
					certificate = EnterpriseDT.Net.Ftp.Ssl.SSLFTPCertificate.CreateFromPFX(fileName, pfxPassword);
				}
			}
			catch (Exception)
			{
				MessageBox.Show(owner, "Could not read certificate file.", "File Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
				return null;
			}
			if (privateKeyNeeded)
			{
				// The same dialog object is reused for the key file, with a new title, filter and
				// default extension.
				openFileDialog.Title = "Choose a private key file";
				openFileDialog.Filter = "PVK Files (*.pvk)|*.pvk|All Files (*.*)|*.*";
				openFileDialog.DefaultExt = "pvk";
				if (openFileDialog.ShowDialog(owner) != DialogResult.OK)
				{
					return null;
				}
				PasswordEntry.PasswordEntryForm pvkPasswordDialog = new PasswordEntry.PasswordEntryForm();
				pvkPasswordDialog.Text = "Please enter the password of the PVK File";
				if (pvkPasswordDialog.ShowDialog(owner) != DialogResult.OK)
				{
					return null;
				}
				string pvkPass = pvkPasswordDialog.GetPassword();
				string pvkFile = openFileDialog.FileName;
				try
				{
					// The key file and password are attached to the certificate loaded above. A
					// failure discards the whole result rather than returning a certificate
					// without a key.
					certificate.AssociatePrivateKey(pvkFile, pvkPass);
				}
				catch (Exception)
				{
					MessageBox.Show(owner, "Could not read private key file.", "File Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
					return null;
				}
			}
			return certificate;
		}
	}
}
