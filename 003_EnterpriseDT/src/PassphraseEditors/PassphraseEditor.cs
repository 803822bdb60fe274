/*
 * Property editor for a private key passphrase. It opens a PasswordDialog preloaded with the
 * current ClientPrivateKeyPassphrase of the edited SecureFTPConnection, taken either directly or
 * through a ConnectionWrapper. OK replaces the value with the typed password; a cancel, or any
 * exception shown in a message box, keeps the old value.
 */
using System;
using System.Windows.Forms;
using EnterpriseDT.Net.Ftp;
using System.Drawing.Design;
using System.ComponentModel;
namespace PassphraseEditors
{
    [Obsolete("This component is no longer supported.")]
    internal class PassphraseEditor : UITypeEditor
	{
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.Modal;
		}
		public override object EditValue(ITypeDescriptorContext context, IServiceProvider  provider, object  value)
		{
			try
			{
				PasswordDialog dialog = new PasswordDialog();
				if (context.Instance is SecureFTPConnection)
				{
					dialog.Password = ((SecureFTPConnection)context.Instance).ClientPrivateKeyPassphrase;
				}
				else
				{
					// For a wrapper, the wrapped connection is cast to SecureFTPConnection; for
					// any other instance the dialog's Password is left unset.
					if (context.Instance is ConnectionWrapper)
					{
						dialog.Password = ((SecureFTPConnection)((ConnectionWrapper)context.Instance).GetConnection()).ClientPrivateKeyPassphrase;
					}
				}
				dialog.Text = "Client Key File Passphrase";
				dialog.GetPasswordLabel().Text = "Passphrase";
				if (dialog.ShowDialog() == DialogResult.OK)
				{
					value = dialog.Password;
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message);
			}
			return value;
		}
	}
}
