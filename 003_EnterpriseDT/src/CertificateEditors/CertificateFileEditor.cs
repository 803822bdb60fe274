/*
 * Lets a property grid pick a certificate file. EditValue calls BrowseForCertificate, which shows
 * a file dialog, checks the extension and loads the file as an SSLFTPCertificate using a method
 * chosen by that extension. A cancel, a wrong extension or a load failure all yield null, and
 * EditValue then keeps the property's current value.
 */
using System;
using System.Windows.Forms;
using EnterpriseDT.Net.Ftp.Ssl;
using System.Drawing.Design;
using System.ComponentModel;
namespace CertificateEditors
{
    [Obsolete("This component is no longer supported.")]
	internal class CertificateFileEditor : UITypeEditor
	{
		/// <summary>
		/// Modal style makes the property grid show an ellipsis button that opens EditValue, rather
		/// than a dropdown.
		/// </summary>
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.Modal;
		}
		public override object EditValue(ITypeDescriptorContext context, IServiceProvider  provider, object  value)
		{
			SSLFTPCertificate certificate = BrowseForCertificate(null, true);
			// A null certificate means the user cancelled or the file could not be used, so the
			// incoming value is returned unchanged.
			if (certificate == null)
			{
				return value;
			}
			return certificate;
		}
		public static SSLFTPCertificate BrowseForCertificate(Form owner, bool  serverCertificate)
		{
			OpenFileDialog dialog = new OpenFileDialog();
			dialog.Title = "Choose a server certificate file";
			dialog.Filter = "Certificate Files (*.cer,*.pem)|*.cer;*.pem";
			dialog.DefaultExt = "cer";
			if (dialog.ShowDialog(owner) != DialogResult.OK)
			{
				return null;
			}
			string fileName = dialog.FileName;
			// The extension check goes through ToUpper, so it ignores case and "host.Pem" passes;
			// the dialog filter alone does not stop the user typing other names.
			if (!fileName.ToUpper().EndsWith(".CER") && !fileName.ToUpper().EndsWith(".PEM"))
			{
				MessageBox.Show(owner, "Please select a file with one of the following extensions: cer, pem.", "Unrecognized Certificate File", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return null;
			}
			SSLFTPCertificate certificate = null;
			try
			{
				// The same upper-cased suffix chooses the loader: CreateFromCER for .CER and
				// CreateFromPEM for .PEM.
				if (fileName.ToUpper().EndsWith(".CER"))
				{
					certificate = SSLFTPCertificate.CreateFromCER(fileName);
				}
				else
				{
					if (fileName.ToUpper().EndsWith(".PEM"))
					{
						certificate = SSLFTPCertificate.CreateFromPEM(fileName);
					}
					else
					{
						MessageBox.Show(owner, "Unknown certificate file extension (must be .CER or .PEM)", "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
						return null;
					}
				}
			}
			catch (Exception)
			{
				// Any exception from reading or parsing the chosen file is reported in one message
				// box and turned into a null result.
				MessageBox.Show(owner, "Could not read certificate file.", "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
				return null;
			}
			return certificate;
		}
	}
}
