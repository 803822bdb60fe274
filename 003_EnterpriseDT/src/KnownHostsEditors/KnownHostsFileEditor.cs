/*
 * Lets a property grid pick a known-hosts file path. EditValue passes the current string to
 * BrowseForKnownHosts, which opens a file dialog starting at that name; cancelling returns the
 * given name, so the property keeps its value.
 */
using System;
using System.Windows.Forms;
using System.Drawing.Design;
using System.ComponentModel;
namespace KnownHostsEditors
{
    [Obsolete("This component is no longer supported.")]
    internal class KnownHostsFileEditor : UITypeEditor
	{
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.Modal;
		}
		public override object EditValue(ITypeDescriptorContext context, IServiceProvider  provider, object  value)
		{
			return BrowseForKnownHosts(null, (string)value);
		}
		public static String BrowseForKnownHosts(Form owner, string fileName)
		{
			OpenFileDialog dialog = new OpenFileDialog();
			dialog.FileName = fileName;
			dialog.ShowReadOnly = true;
			dialog.RestoreDirectory = true;
			// With CheckFileExists set, the dialog refuses names of files that do not exist, so an
			// OK result names a file that existed when it was chosen.
			dialog.CheckFileExists = true;
			dialog.Title = "Choose a known-hosts file";
			dialog.Filter = "All Files (*.*)|*.*";
			if (dialog.ShowDialog(owner) != DialogResult.OK)
			{
				return fileName;
			}
			return dialog.FileName;
		}
	}
}
