/*
 * Property-grid editor that edits a client private key passphrase in a modal password dialog.
 * EditValue pre-fills the dialog from the SecureFTPConnection being edited, either directly or
 * through a ConnectionHost's connection. It returns the typed text only when the user presses OK;
 * on cancel, or after any exception shown in a message box, the incoming value is returned
 * unchanged.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing.Design;

namespace PassphraseEditors
{
	[Obsolete("This component is no longer supported.")]
	internal class PassphraseEditor : System.Drawing.Design.UITypeEditor
	{
		public override System.Drawing.Design.UITypeEditorEditStyle GetEditStyle(System.ComponentModel.ITypeDescriptorContext context)
		{
			// Modal makes the property grid show an ellipsis button that calls EditValue.
			return UITypeEditorEditStyle.Modal;
		}

		public override object EditValue(System.ComponentModel.ITypeDescriptorContext context, System.IServiceProvider provider, object value)
		{
			try
			{
				PasswordPrompts.PasswordPromptForm form = new PasswordPrompts.PasswordPromptForm();
				// If the instance is neither type, the form's Password is left as the form itself
				// set it.
				if (context.Instance	is EnterpriseDT.Net.Ftp.SecureFTPConnection)
					form.Password = ((EnterpriseDT.Net.Ftp.SecureFTPConnection)context.Instance).ClientPrivateKeyPassphrase;
				else if (context.Instance is ConnectionHosts.ConnectionHost)
					form.Password = ((EnterpriseDT.Net.Ftp.SecureFTPConnection)((ConnectionHosts.ConnectionHost)context.Instance).GetConnection()).ClientPrivateKeyPassphrase;
				form.Text = "Client Key File Passphrase";
				form.GetPasswordLabel().Text = "Passphrase";
				// Only OK replaces value, so closing the dialog any other way keeps the current
				// passphrase.
				if (form.ShowDialog() == System.Windows.Forms.DialogResult.OK)
				{
					value = form.Password;
				}
			}
			catch (Exception x)
			{
				MessageBox.Show(x.Message);
			} 
			return value;
		}

		public PassphraseEditor() 
		{
		}
	}
}
