/*
 * Lets a property grid pick a client private key file in a modal file dialog and then asks for its
 * passphrase. EditValue finds the connection behind the edited object, either directly or through
 * a ConnectionProxy. BrowseKeyFile runs both dialogs, writes the passphrase straight to that
 * connection and returns the chosen path as the new value.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.IO;
using System.Windows.Forms;

namespace KeyFileEditors
{
	[Obsolete("This component is no longer supported.")]
	internal class KeyFileEditor : UITypeEditor
	{
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.Modal;
		}

		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			EnterpriseDT.Net.Ftp.SecureFTPConnection secureFTPConnection = null;
			if (context.Instance is EnterpriseDT.Net.Ftp.SecureFTPConnection)
			{
				secureFTPConnection = (EnterpriseDT.Net.Ftp.SecureFTPConnection)context.Instance;
			}
			else if (context.Instance is ConnectionProxy)
			{
				secureFTPConnection =
					(EnterpriseDT.Net.Ftp.SecureFTPConnection)((ConnectionProxy)context.Instance).AMxhpCFVk6q();
			}
			// If the instance is neither type, connection stays null and the dialog opens with an
			// empty file name.
			return BrowseKeyFile(null, secureFTPConnection);
		}

		public static string BrowseKeyFile(Form owner, EnterpriseDT.Net.Ftp.SecureFTPConnection connection)
		{
			OpenFileDialog openFileDialog = new OpenFileDialog();
			openFileDialog.FileName = ((connection != null) ? connection.ClientPrivateKeyFile : "");
			openFileDialog.ShowReadOnly = true;
			openFileDialog.RestoreDirectory = true;
			openFileDialog.CheckFileExists = true;
			openFileDialog.Title = "Choose a private key file";
			openFileDialog.Filter = "All Files (*.*)|*.*";
			// Cancelling returns the current key file path, so the property keeps its value; with
			// no connection it returns an empty string.
			if (openFileDialog.ShowDialog(owner) != DialogResult.OK)
			{
				return (connection != null) ? connection.ClientPrivateKeyFile : "";
			}
			PasswordDialog passwordDialog = new PasswordDialog();
			if (connection != null)
			{
				passwordDialog.Password = connection.ClientPrivateKeyPassphrase;
			}
			passwordDialog.Text = "Client Key File Passphrase";
			passwordDialog.y3sh950bULT().Text = "Passphrase";
			// The passphrase is stored only on OK with a connection present; the chosen path is
			// returned even if this dialog is cancelled.
			if (passwordDialog.ShowDialog() == DialogResult.OK && connection != null)
			{
				connection.ClientPrivateKeyPassphrase = passwordDialog.Password;
			}
			return openFileDialog.FileName;
		}
	}
}
