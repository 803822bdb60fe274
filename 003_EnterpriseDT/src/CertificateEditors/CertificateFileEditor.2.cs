/*
 * Lets a property grid pick an SSLFTPCertificate from a .cer or .pem file. EditValue opens the
 * file dialog through ShowCertificateDialog and keeps the old value whenever that returns null,
 * which happens on cancel, a wrong extension or a failed load. The wrong-extension and failed-load
 * cases are each reported in a message box first.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing.Design;
using EnterpriseDT.Net.Ftp.Ssl;

namespace CertificateEditors {
    class CertificateFileEditor:System.Drawing.Design.UITypeEditor{
public override System.Drawing.Design.UITypeEditorEditStyle GetEditStyle ( System.ComponentModel.ITypeDescriptorContext  context)
		{
			// Modal makes the grid show a button that opens the dialog in EditValue.
			return System.Drawing.Design.UITypeEditorEditStyle.Modal ; 
		}
public override object EditValue(System.ComponentModel.ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			// No owner window is passed, and the context and provider are not used.
			SSLFTPCertificate certificate=ShowCertificateDialog(null,true);
			if (certificate == null)
			{
				return value;
			}
			return certificate;
		}

public static SSLFTPCertificate ShowCertificateDialog(Form owner, bool option)
		{		
			OpenFileDialog dialog=new OpenFileDialog();
			dialog.Title="Choose a server certificate file";
			dialog.Filter="Certificate Files (*.cer,*.pem)|*.cer;*.pem";
			dialog.DefaultExt="cer";
			if (dialog.ShowDialog(owner) != DialogResult.OK)
			{
				return null;
			}
			
			string fileName=dialog.FileName;
			// The filter can be bypassed by typing a name, so the extension is checked here
			// case-insensitively; for example "Server.Pem" passes.
			if (!((fileName.ToUpper()).EndsWith(".CER") || (fileName.ToUpper()).EndsWith(".PEM")))
			{
				MessageBox.Show(owner,"Please select a file with one of the following extensions: cer, pem.","Unrecognized Certificate File",MessageBoxButtons.OK,MessageBoxIcon.Exclamation);
				return null;
			}

			SSLFTPCertificate certificate=null;
			try
			{
				if ((fileName.ToUpper()).EndsWith(".CER"))
				{
					certificate=SSLFTPCertificate.CreateFromCER(fileName);
				}
				else if((fileName.ToUpper()).EndsWith(".PEM"))
				{
					certificate=SSLFTPCertificate.CreateFromPEM(fileName);
				}
				else
				{
					MessageBox.Show(owner,"Unknown certificate file extension (must be .CER or .PEM)", "File Error",MessageBoxButtons.OK,MessageBoxIcon.Hand);
					return null;
				}
			}
			catch(System.Exception)
			{
				MessageBox.Show(owner,"Could not read certificate file.", "File Error",MessageBoxButtons.OK,MessageBoxIcon.Hand);
				return null;	
			}
			
			return certificate;
		}
    }
}
