/*
 * Design-time designer for an FTP connection component: it adds a "Certificate Manager" verb to
 * the inherited verb list and supplies the editor form for the connection. Choosing the verb opens
 * a certificate form modally, and any exception raised while showing it is reported in a message
 * box with type, message and stack trace instead of propagating to the designer host.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel.Design;
using ConnectionDesigners;

namespace CertificateManagerDesign
{
	[Obsolete("This component is no longer supported.")]
	internal class CertificateManagerDesigner : ConnectionDesignerBase
	{
		internal CertificateManagerDesigner(System.ComponentModel.IComponent component) : base(component)
		{
			// The command ID is built in the static constructor, which has run before any instance
			// exists, so it is already set here.
			ConnectionVerbs.Add(new DesignerVerb("Certificate Manager", new EventHandler(OnCertificateManager), CertificateManagerCommandId));
		}

		protected override Form CreateConnectionEditor(EnterpriseDT.Net.Ftp.ExFTPConnection connection)
		{
			// The cast requires the connection to be a SecureFTPConnection; any other
			// ExFTPConnection subtype throws InvalidCastException.
			return new ConnectionEditorForms.ConnectionEditorForm((EnterpriseDT.Net.Ftp.SecureFTPConnection) connection);
		}

		private void OnCertificateManager ( object sender , EventArgs e )
		{
			ShowCertificateManager();
		}

		private void ShowCertificateManager()
		{
			try
			{
				EnterpriseDT.Net.Ftp.Design.CertForm cerFrm = new EnterpriseDT.Net.Ftp.Design.CertForm();
				cerFrm.ShowDialog();
				cerFrm.Dispose();
			}
			catch (Exception x)
			{
				System.Windows.Forms.MessageBox.Show(x.GetType().FullName + ": " + x.Message + "\n" + x.StackTrace);
			}
		}

		public static System.Guid CommandSetGuid;
		public static CommandID CertificateManagerCommandId;

		/// <summary>
		/// Runs once per type, so every designer instance shares the same GUID with command number
		/// 1.
		/// </summary>
		static CertificateManagerDesigner()
		{
			CommandSetGuid = new System.Guid("{4959F052-59DB-4e94-8244-799BBBBC9359}");
			CertificateManagerCommandId = new CommandID(CommandSetGuid,1);
		}
	}
}
