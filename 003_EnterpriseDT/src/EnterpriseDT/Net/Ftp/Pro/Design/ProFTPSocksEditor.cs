using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Drawing.Design;
using EnterpriseDT.Util.Socks;
using EnterpriseDT.Net.Ftp.Pro;

namespace EnterpriseDT.Net.Ftp.Pro.Design
{
	/// <summary>
	/// Provides editing of SocksContext properties. Displays a modal dialog that
	/// allows editing of the SOCKS server details.
	/// </summary>
	/// <include file="FTPDocs.xml" path="//Class[@name='ProFTPSocksEditor']/CompletedBy/*" />
	public class ProFTPSocksEditor : UITypeEditor
	{
        public override UITypeEditorEditStyle GetEditStyle (ITypeDescriptorContext Context)
		{
			return UITypeEditorEditStyle.Modal;
		}

        public override object EditValue(ITypeDescriptorContext Context, IServiceProvider provider, object value) 
		{
			// An existing SocksContext seeds the dialog. A null or other value opens an empty
			// dialog.
			SocksProxyDialog dlg;
			// Use old value if present
			if (value is SocksContext)
				dlg = new SocksProxyDialog((SocksContext)value);
			else
				dlg = new SocksProxyDialog();

			// Only OK replaces the value; otherwise the value passed in is returned unchanged.
			if (dlg.ShowDialog() == DialogResult.OK)
			{
				value = dlg.ProxySettings;
			}
			return value;
        }
	}
}
