/*
 * Edits a connection's password in a modal dialog prefilled from the FTPConnection or
 * ConnectionProxy being edited, and returns the new text on OK or the unchanged value otherwise.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;

namespace PasswordEditors
{
    [Obsolete("This component is no longer supported.")]
    internal class PasswordEditor : UITypeEditor
    {
        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }

        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            try
            {
                PasswordDialog passwordDialog = new PasswordDialog();
                // If the instance is neither type, the dialog opens with its default password.
                if (context.Instance is global::EnterpriseDT.Net.Ftp.FTPConnection)
                {
                    passwordDialog.Password = ((global::EnterpriseDT.Net.Ftp.FTPConnection)context.Instance).Password;
                }
                else if (context.Instance is ConnectionProxy)
                {
                    passwordDialog.Password = ((ConnectionProxy)context.Instance).AMxhpCFVk6q().Password;
                }
                passwordDialog.Text = "Password";
                if (passwordDialog.ShowDialog() == DialogResult.OK)
                {
                    value = passwordDialog.Password;
                }
            }
            catch (Exception ex)
            {
                // An exception is reported in a message box instead of reaching the property grid.
                // Value is still the original here, so the property stays unchanged.
                MessageBox.Show(ex.Message);
            }
            return value;
        }
    }
}
