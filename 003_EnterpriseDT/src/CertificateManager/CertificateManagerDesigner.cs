using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Design;

namespace CertificateManager
{
	/// <summary>
	/// Custom designer for the connection component
	/// for adding menu items
	/// </summary>
	[System.Obsolete("This component is no longer supported.")]
	internal class CertificateManagerDesigner : ConnectionDesignerBase
	{
		/// <summary>
		/// Guid identifying the designer's commands
		/// </summary>
		public static Guid DesignerGuid = new Guid("{4959F052-59DB-4e94-8244-799BBBBC9359}");

		/// <summary>
		/// Custom Designer Command
		/// </summary>
		public static CommandID CertificateVerbCommand = new CommandID(DesignerGuid, 1);

		/// <summary>
		/// Creates the designer and adds the certificate manager verb
		/// </summary>
		internal CertificateManagerDesigner(IComponent component) : base(component)
		{
			
			// add the certificate manager verb
			Menus.Add(
				new DesignerVerb("Certificate Manager", new EventHandler(CertManager), CertificateManagerDesigner.CertificateVerbCommand)
				);
		}


		/// <summary>
		/// Create the properties form for this component.
		/// </summary>
		protected override Form CreateConnectionForm(ExFTPConnection connComp)
		{
			// The cast throws if this designer is attached to a connection that is not a
			// SecureFTPConnection.
			return new SecureConnectionForm((SecureFTPConnection)connComp);
		}

		/// <summary>
		/// Event Handler for the Designer Command 'CertManager'
		/// </summary>
		private void CertManager(object s, EventArgs e)
		{
			this.ShowCertManager();
		}


		/// <summary>
		/// Method that shows the CertManager
		/// </summary>
		private void ShowCertManager()
		{
			// Errors are shown in a message box so a failure does not escape into the design
			// environment.
			try
			{
				CertForm form = new CertForm();
				form.ShowDialog();
				// Dispose is skipped if ShowDialog throws, since it is not in a finally block.
				form.Dispose();
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.GetType().FullName + ": " + ex.Message + "\n" + ex.StackTrace);
			}
		}
	}
}
