/*
 * Lets the user pick a client certificate file in a modal property editor and returns it as an
 * SSLFTPCertificate. EditValue and the two static helpers all end in BrowseForCertificate, with
 * exportable always false. BrowseForCertificate runs a chain of dialogs: a file picker, an
 * extension check, a password prompt for PFX/P12 files, loading by extension, and then an optional
 * PVK key file with its own password. Every cancel or load failure ends the chain with null, which
 * EditValue turns into keeping the old value.
 */
namespace CertificateUI
{
    using EnterpriseDT.Net.Ftp.Ssl;
    using PasswordDialog = PasswordDialogs.PasswordForm;
    using System;
    using System.ComponentModel;
    using System.Drawing.Design;
    using System.IO;
    using System.Windows.Forms;

    [Obsolete("This component is no longer supported.", false)]
    internal class CertificateFileEditor : UITypeEditor
    {
        /// <summary>
        /// Passes no owner form and always asks for a private key; a null result from a cancel or
        /// an error leaves the property's current value unchanged.
        /// </summary>
        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            SSLFTPCertificate certificate = ShowCertificateDialog(null, true);
            if (certificate == null)
            {
                return value;
            }
            return certificate;
        }

        /// <summary>
        /// Modal tells the property grid to open this editor as a dialog through EditValue rather
        /// than as a drop-down.
        /// </summary>
        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }

        public static SSLFTPCertificate ShowCertificateDialogWithTitle(Form owner, string title, bool askForPrivateKey)
        {
            return BrowseForCertificate(owner, title, askForPrivateKey, false);
        }

        /// <summary>
        /// Reports its own errors in message boxes, so callers only need to check for null.
        /// exportable goes unchanged to both PFX loading and private-key association.
        /// </summary>
        public static SSLFTPCertificate BrowseForCertificate(Form owner, string title, bool askForPrivateKey, bool exportable)
        {
            SSLFTPCertificate certificate;
            OpenFileDialog dialog = new OpenFileDialog();
            dialog.Title = title;
            dialog.Filter = "Certificate Files (*.cer,*.pem,*.pfx,*.p12)|*.cer;*.pem;*.pfx;*.p12";
            dialog.DefaultExt = "cer";
            if (dialog.ShowDialog(owner) != DialogResult.OK)
            {
                return null;
            }
            string fileName = dialog.FileName;
            // The check ignores case through ToUpper, so "client.Pfx" becomes "CLIENT.PFX" and is
            // accepted.
            if ((!fileName.ToUpper().EndsWith(".CER") && !fileName.ToUpper().EndsWith(".PEM")) && (!fileName.ToUpper().EndsWith(".PFX") && !fileName.ToUpper().EndsWith(".P12")))
            {
                MessageBox.Show(owner, "Please select a file with one of the following extensions: cer, pem, pfx, p12.", "Unrecognized Certificate File", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return null;
            }
            string pwd = null;
            if (fileName.ToUpper().EndsWith(".PFX") || fileName.ToUpper().EndsWith(".P12"))
            {
                PasswordDialog kw = new PasswordDialog();
                kw.Text = "Please enter the password of the PFX/P12 File";
                if (kw.ShowDialog(owner) != DialogResult.OK)
                {
                    return null;
                }
                pwd = kw.Password;
                // After a PFX/P12 password is taken, the PVK prompt below is skipped even if the
                // caller asked for a private key.
                askForPrivateKey = false;
            }
            certificate = null;
            try
            {
                if (fileName.ToUpper().EndsWith(".CER"))
                {
                    certificate = SSLFTPCertificate.CreateFromCER(fileName);
                }
                else if (fileName.ToUpper().EndsWith(".PEM"))
                {
                    certificate = SSLFTPCertificate.CreateFromPEM(fileName);
                }
                else if (fileName.ToUpper().EndsWith(".PFX") || fileName.ToUpper().EndsWith(".P12"))
                {
                    certificate = SSLFTPCertificate.CreateFromPFX(fileName, pwd, exportable);
                }
                else
                {
                    MessageBox.Show(owner, "Unknown certificate file extension (must be .CER, .PEM, .PFX or P12)", "File Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return null;
                }
            }
            catch (Exception)
            {
                // Any exception from the three loaders gets this one generic message, and no
                // certificate is returned.
                MessageBox.Show(owner, "Could not read certificate file.", "File Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return null;
            }
            if (askForPrivateKey)
            {
                // The same OpenFileDialog is reused, so its title, filter and default extension
                // are replaced before it is shown again.
                dialog.Title = "Choose a private key file";
                dialog.Filter = "PVK Files (*.pvk)|*.pvk|All Files (*.*)|*.*";
                dialog.DefaultExt = "pvk";
                if (dialog.ShowDialog(owner) != DialogResult.OK)
                {
                    return null;
                }
                PasswordDialog kw2 = new PasswordDialog();
                kw2.Text = "Please enter the password of the PVK File";
                if (kw2.ShowDialog(owner) != DialogResult.OK)
                {
                    return null;
                }
                string password = kw2.Password;
                string path = dialog.FileName;
                try
                {
                    // The key is attached to the certificate loaded above; if this throws, that
                    // certificate is discarded and null is returned.
                    certificate.AssociatePrivateKey(path, password, exportable);
                }
                catch (Exception)
                {
                    MessageBox.Show(owner, "Could not read private key file.", "File Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return null;
                }
            }
            return certificate;
        }

        /// <summary>
        /// The entry point EditValue uses, with a fixed title for the file dialog.
        /// </summary>
        public static SSLFTPCertificate ShowCertificateDialog(Form owner, bool askForPrivateKey)
        {
            return BrowseForCertificate(owner, "Choose a client certificate file", askForPrivateKey, false);
        }
    }
}
