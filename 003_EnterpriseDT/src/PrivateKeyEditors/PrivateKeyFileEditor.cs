/*
 * Property editor that picks a client private key file for a SecureFTPConnection, found either
 * directly or through a ConnectionWrapper. BrowseForPrivateKey shows a file dialog starting at the
 * connection's ClientPrivateKeyFile, then a passphrase dialog whose OK result is written straight
 * onto the connection. Only the path is returned, so the passphrase change happens as a side
 * effect of editing the file property.
 */
using System;
using System.Windows.Forms;
using EnterpriseDT.Net.Ftp;
using System.Drawing.Design;
using System.ComponentModel;
namespace PrivateKeyEditors
{
    [Obsolete("This component is no longer supported.")]
    internal class PrivateKeyFileEditor : UITypeEditor
	{
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.Modal;
		}
		public override object EditValue(ITypeDescriptorContext context, IServiceProvider  provider, object  value)
		{
			SecureFTPConnection connection = null;
			if (context.Instance is SecureFTPConnection)
			{
				connection = (SecureFTPConnection)context.Instance;
			}
			else
			{
				if (context.Instance is ConnectionWrapper)
				{
					connection = (SecureFTPConnection)((ConnectionWrapper)context.Instance).GetConnection();
				}
			}
			return BrowseForPrivateKey(null, connection);
		}
		public static string BrowseForPrivateKey(Form  owner, SecureFTPConnection  connection)
		{
			OpenFileDialog dialog = new OpenFileDialog();
			dialog.FileName = connection != null ? connection.ClientPrivateKeyFile : "";
			dialog.ShowReadOnly = true;
			dialog.RestoreDirectory = true;
			dialog.CheckFileExists = true;
			dialog.Title = "Choose a private key file";
			dialog.Filter = "All Files (*.*)|*.*";
			if (dialog.ShowDialog(owner) != DialogResult.OK)
			{
				// Cancel returns the connection's current key file, or null when there is no
				// connection; the editor's incoming value is not consulted.
				return connection != null ? connection.ClientPrivateKeyFile : null;
			}
			PasswordDialog passphraseDialog = new PasswordDialog();
			if (connection != null)
			{
				passphraseDialog.Password = connection.ClientPrivateKeyPassphrase;
			}
			passphraseDialog.Text = "Client Key File Passphrase";
			passphraseDialog.GetPasswordLabel().Text = "Passphrase";
			// The passphrase dialog is shown even without a connection, but its result is then
			// discarded; cancelling it still returns the chosen file.
			if (passphraseDialog.ShowDialog() == DialogResult.OK && connection != null)
			{
				connection.ClientPrivateKeyPassphrase = passphraseDialog.Password;
			}
			return dialog.FileName;
		}
	}
}
