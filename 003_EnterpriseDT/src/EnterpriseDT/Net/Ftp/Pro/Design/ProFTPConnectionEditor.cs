using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Drawing.Design;
using EnterpriseDT.Net.Ftp.Pro;

namespace EnterpriseDT.Net.Ftp.Pro.Design
{
	/// <summary>
	/// Provides editing of FTPConnection properties. Displays a modal dialog that
	/// allows editing of the FTP connection details.
	/// </summary>
	/// <include file="FTPDocs.xml" path="//Class[@name='ProFTPConnectionEditor']/CompletedBy/*" />
	public class ProFTPConnectionEditor : UITypeEditor
	{
        public override UITypeEditorEditStyle GetEditStyle (ITypeDescriptorContext Context)
		{
			return UITypeEditorEditStyle.Modal;
		}

        public override object EditValue(ITypeDescriptorContext Context, IServiceProvider provider, object value) 
		{
			try
			{
				// The cast throws unless the edited instance is a ProFTPConnection. The exception
				// then goes to the message box below.
				ProFTPConnection connection =  (ProFTPConnection)Context.Instance;

				// Enable events and cross-thread operation while the dialog is open
				bool eventsEnabled = connection.EventsEnabled;
				// Both flags are saved so the component's own settings can be put back once the
				// dialog closes.
				bool useGUIThread = connection.UseGuiThreadIfAvailable;
				connection.EventsEnabled = true;
				connection.UseGuiThreadIfAvailable = true;

				ProFTPConnectionDialog dlg = new ProFTPConnectionDialog(connection);
				dlg.ShowDialog();
				dlg.Dispose();

				connection.EventsEnabled = eventsEnabled;
				connection.UseGuiThreadIfAvailable = useGUIThread;
			} 
			catch (Exception ex)
			{
				MessageBox.Show(ex.GetType().FullName + ": " + ex.Message + "\n" + ex.StackTrace);
			}
			// The dialog edits the connection in place, so the property value itself is always
			// returned unchanged.
			return value;
        }
	}
	/// <summary>
	/// Provides editing of FTPConnection properties. Displays a modal dialog that
	/// allows editing of the FTP connection details.
	/// </summary>
	/// <include file="FTPDocs.xml" path="//Class[@name='ProFTPConnectionDesigner']/CompletedBy/*" />
	public class ProFTPConnectionDesigner : ComponentDesigner
	{
		/// <summary>
		/// Set in Initialize. DoDefaultAction and Verbs depend on it, so they must not run before
		/// Initialize.
		/// </summary>
		private ConnectionDesignHelper _adapter;

		/// <summary>
		/// Dummy constructor.
		/// </summary>
        public ProFTPConnectionDesigner()
		{}

        public override void Initialize(IComponent component)
		{
			base.Initialize (component);
			_adapter = new ConnectionDesignHelper(component);
		}

        public override void DoDefaultAction()
		{
			// The designer's default action, such as a double-click, opens the property sheet.
			_adapter.OpenPropertySheet();
		}

		public override DesignerVerbCollection Verbs 
        {
            get
			{
				return _adapter.GetVerbs();
			}
		}
	}
}
