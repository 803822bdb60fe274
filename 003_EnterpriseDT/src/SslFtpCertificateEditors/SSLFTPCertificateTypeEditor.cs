using System;
using System.Drawing.Design;
using System.Windows.Forms;
using ComponentModel = System.ComponentModel;

using EnterpriseDT.Net.Ftp.Ssl;

namespace SslFtpCertificateEditors
{
	
	/// <summary> 
	/// Implements a visual dialog box and file browser to allow users to
	/// select an SSL client certificate file.
	/// </summary>
	/// <remarks>
	/// <para>
	/// This class enhances the designer experience by adding a dialog that
	/// allows the developer to select client certificates from the file system.
	/// Supported formats are CER, PEM, PFX and P12, as described in the
	/// <see cref="SSLFTPCertificate"/> documentation.
	/// </para>
	/// </remarks>
	[Obsolete("This component is no longer supported.")]
	internal class SSLFTPCertificateTypeEditor:UITypeEditor
	{
		/// <summary> 
		/// Returns the modal edit style.
		/// </summary>
		public override UITypeEditorEditStyle GetEditStyle(ComponentModel.ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.Modal;
		}
		
		/// <summary> 
		/// Presents the certificate selection dialog and returns the chosen certificate,
		/// or the original value if the dialog was cancelled.
		/// </summary>
		public override System.Object EditValue(ComponentModel.ITypeDescriptorContext context, System.IServiceProvider provider, System.Object value)
		{
			// The context, provider and current value are not used. The dialog always opens with
			// no parent form and allows private-key selection.
			SSLFTPCertificate cert = ChooseCertificate(null, true);
			if (cert == null)
			{
				// A cancelled or failed selection leaves the property value as it was.
				return value;
			}
			return cert;
		}
		
		/// <summary> 
		/// Presents an SSLFTPCertificate selection dialog.
		/// </summary>
		/// <param name="dialogParent">
		/// The form acting as the parent of the dialog
		/// or <see langword="null"/>.
		/// </param>
		/// <param name="allowPrivateKeyAssociation">
		/// Whether to prompt for the private key file after choosing the
		/// certificate. Either <see langword="true"/> to allow overwriting
		/// of the private key, or <see langword="false"/> to prevent it.
		/// </param>
		/// <returns>
		/// Returns a new SSLFTPCertificate object that has been populated
		/// according to the user's selection, or <see langword="null"/>
		/// if the dialog was cancelled.
		/// </returns>
		public static SSLFTPCertificate ChooseCertificate(Form dialogParent, bool allowPrivateKeyAssociation)
		{
			return ShowCertificateDialog(dialogParent, "Choose a client certificate file", allowPrivateKeyAssociation, false);
		}
		
		/// <summary> 
		/// Presents an SSLFTPCertificate selection dialog.
		/// </summary>
		/// <param name="dialogParent">
		/// The form acting as the parent of the dialog
		/// or <see langword="null"/>.
		/// </param>
		/// <param name="dialogTitle">
		/// The title of the dialog.
		/// </param>
		/// <param name="allowPrivateKeyAssociation">
		/// Whether to prompt for the private key file after choosing the
		/// certificate. Either <see langword="true"/> to allow overwriting
		/// of the private key, or <see langword="false"/> to prevent it.
		/// </param>
		/// <returns>
		/// Returns a new SSLFTPCertificate object that has been populated
		/// according to the user's selection, or <see langword="null"/>
		/// if the dialog was cancelled.
		/// </returns>
		public static SSLFTPCertificate ChooseCertificate(Form dialogParent, System.String dialogTitle, bool allowPrivateKeyAssociation)
		{
			return ShowCertificateDialog(dialogParent, dialogTitle, allowPrivateKeyAssociation, false);
		}
		
		/// <summary> 
		/// Presents an SSLFTPCertificate selection dialog.
		/// </summary>
		/// <param name="dialogParent">
		/// The form acting as the parent of the dialog
		/// or <see langword="null"/>.
		/// </param>
		/// <param name="dialogTitle">
		/// The title of the dialog.
		/// </param>
		/// <param name="allowPrivateKeyAssociation">
		/// Whether to prompt for the private key file after choosing the
		/// certificate. Either <see langword="true"/> to allow overwriting
		/// of the private key, or <see langword="false"/> to prevent it.
		/// </param>
		/// <param name="allowFingerprintOnly">
		/// Passed on when loading a PFX/P12 file or associating a private key.
		/// </param>
		/// <returns>
		/// Returns a new SSLFTPCertificate object that has been populated
		/// according to the user's selection, or <see langword="null"/>
		/// if the dialog was cancelled.
		/// </returns>
		public static SSLFTPCertificate ShowCertificateDialog(Form dialogParent, System.String dialogTitle, bool allowPrivateKeyAssociation, bool allowFingerprintOnly)
		{
			OpenFileDialog dlg = new OpenFileDialog();
			dlg.Title = dialogTitle;
			dlg.Filter = "Certificate Files (*.cer,*.pem,*.pfx,*.p12)|*.cer;*.pem;*.pfx;*.p12";
			dlg.DefaultExt = "cer";
			if (dlg.ShowDialog(dialogParent) != DialogResult.OK)
			{
				return null;
			}
			System.String fileName = dlg.FileName;
			// The filter does not stop a user typing any other name, so the extension is checked
			// again, ignoring case.
			if (!fileName.ToUpper().EndsWith(".CER") && !fileName.ToUpper().EndsWith(".PEM") && !fileName.ToUpper().EndsWith(".PFX") && !fileName.ToUpper().EndsWith(".P12"))
			{
				MessageBox.Show(dialogParent, "Please select a file with one of the following extensions: cer, pem, pfx, p12.", "Unrecognized Certificate File", MessageBoxButtons.OK, MessageBoxIcon.Warning);
				return null;
			}
			// Ask for password if the file is a PFX file
			System.String password = null;
			if (fileName.ToUpper().EndsWith(".PFX") || fileName.ToUpper().EndsWith(".P12"))
			{
				PasswordDialog passwordDlg = new PasswordDialog();
				passwordDlg.Text = "Please enter the password of the PFX/P12 File";
				if (passwordDlg.ShowDialog(dialogParent) != DialogResult.OK)
				{
					return null;
				}
				password = passwordDlg.Password;
				// A PFX/P12 file is opened with a password and the private-key step is always
				// skipped for it, whatever the caller asked for.
				allowPrivateKeyAssociation = false;
			}
			// Now try loading it as a certificate
			SSLFTPCertificate ans = null;
			try
			{
				if (fileName.ToUpper().EndsWith(".CER"))
				{
					ans = SSLFTPCertificate.CreateFromCER(fileName);
				}
				else if (fileName.ToUpper().EndsWith(".PEM"))
				{
					ans = SSLFTPCertificate.CreateFromPEM(fileName);
				}
				else if (fileName.ToUpper().EndsWith(".PFX") || fileName.ToUpper().EndsWith(".P12"))
				{
					ans = SSLFTPCertificate.CreateFromPFX(fileName, password, allowFingerprintOnly);
				}
				else
				{
					MessageBox.Show(dialogParent, "Unknown certificate file extension (must be .CER, .PEM, .PFX or P12)", "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
					return null;
				}
			}
			catch (System.Exception)
			{
				// Any load failure is shown only as a general message and gives null, so the
				// caller cannot tell it apart from a cancelled dialog.
				MessageBox.Show(dialogParent, "Could not read certificate file.", "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
				return null;
			}
			if (allowPrivateKeyAssociation)
			{
				// The same dialog is reused, so its title, filter and default extension are reset
				// for the key file.
				dlg.Title = "Choose a private key file";
				dlg.Filter = "PVK Files (*.pvk)|*.pvk|All Files (*.*)|*.*";
				dlg.DefaultExt = "pvk";
				// Cancelling either the key file or its password discards the certificate already
				// loaded and returns null.
				if (dlg.ShowDialog(dialogParent) != DialogResult.OK)
				{
					return null;
				}
				PasswordDialog passwordDlg = new PasswordDialog();
				passwordDlg.Text = "Please enter the password of the PVK File";
				if (passwordDlg.ShowDialog(dialogParent) != DialogResult.OK)
				{
					return null;
				}
				System.String keyPassword = passwordDlg.Password;
				System.String keyName = dlg.FileName;
				try
				{
					// ans cannot be null here; every path that fails to load it has already
					// returned.
					ans.AssociatePrivateKey(keyName, keyPassword, allowFingerprintOnly);
				}
				catch (System.Exception)
				{
					MessageBox.Show(dialogParent, "Could not read private key file.", "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
					return null;
				}
			}
			return ans;
		}
	}
}
