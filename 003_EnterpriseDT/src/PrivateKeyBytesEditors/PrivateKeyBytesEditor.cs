/*
 * Private key editor that stores key bytes instead of a path. It finds the SecureFTPConnection
 * being edited, lets the inherited BrowseForPrivateKey pick a file and passphrase, and returns
 * that file's contents.
 */
using System;
using System.Windows.Forms;
using EnterpriseDT.Net.Ftp;
using System.Drawing.Design;
using System.ComponentModel;
using System.IO;
namespace PrivateKeyBytesEditors
{
    [Obsolete("This component is no longer supported.")]
    internal class PrivateKeyBytesEditor : PrivateKeyEditors.PrivateKeyFileEditor
	{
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
			// On cancel, BrowseForPrivateKey returns the connection's ClientPrivateKeyFile, so if
			// that file exists its bytes are read and returned again.
			string fileName = BrowseForPrivateKey(null, connection);
			// Any cancel, missing file or read error returns the incoming value, so the previous
			// bytes are kept.
			if (!string.IsNullOrEmpty(fileName) && File.Exists(fileName))
			{
				try
				{
					return File.ReadAllBytes(fileName);
				}
				catch (Exception)
				{
					MessageBox.Show("Failed to open file " + fileName, "Failed to open key file", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
			return value;
		}
	}
}
