/*
 * Supplies two designer verbs, Test Connection and Certificate Manager, for a component that
 * TestConnection casts to ProFTPConnection. The constructor builds the verb collection once, and
 * GetVerbs returns that same collection on each call. Invoking a verb goes through its private
 * handler to a modal dialog. Both dialog paths catch any exception and show its type, message and
 * stack trace in a message box instead of letting it propagate.
 */
namespace DesignerVerbs {

    using System;
    using System.ComponentModel;
    using System.ComponentModel.Design;
    using System.Windows.Forms;
    using EnterpriseDT.Net.Ftp.Pro;

    internal class FtpComponentDesigner {

	private IComponent component;

	/// <summary>
	/// Context menu guid for test connection
	/// </summary>
	public static Guid TestConnectionGuid = new Guid("{4ACA1276-3D70-4df4-B0FD-1DAEA478A2E4}");

	/// <summary>
	/// Context menu guid for the certificate manager
	/// </summary>
	public static Guid CertificateManagerGuid = new Guid("{4959F052-59DB-4e94-8244-799BBBBC9359}");

	/// <summary>
	/// Test Connection Command
	/// </summary>
	public static CommandID TestConnectionCommand = new CommandID(TestConnectionGuid, (int) 0);

	/// <summary>
	/// Certificate Manager Command
	/// </summary>
	public static CommandID CertificateManagerCommand = new CommandID(CertificateManagerGuid, (int) 1);

	private DesignerVerbCollection verbsValue = null;

	internal FtpComponentDesigner(IComponent component) {
	    this.component = component;
	    // Each verb carries its CommandID so a command service can find or invoke it by ID.
	    verbsValue = new DesignerVerbCollection(new DesignerVerb[]
						    {
							new DesignerVerb("Test Connection", new EventHandler(OnTestConnectionVerb), TestConnectionCommand),
							new DesignerVerb("Certificate Manager", new EventHandler(OnCertificateManagerVerb), CertificateManagerCommand),
						    });
	}

	public DesignerVerbCollection GetVerbs() {
	    return verbsValue;
	}

	private void OnCertificateManagerVerb(object sender, System.EventArgs e) {
	    ShowCertificateManager();
	}

	private void ShowCertificateManager() {
	    try {
		// ShowDialog blocks until the user closes the dialog, and only then is the form disposed.
		Form form = new CertificateManagerDialogs.CertificateManagerDialog();
		form.ShowDialog();
		form.Dispose();
	    }
	    catch (Exception ex) {
		System.Windows.Forms.MessageBox.Show(ex.GetType().FullName + ": " + ex.Message + "\n" + ex.StackTrace);
	    }
	}

	private void OnTestConnectionVerb(Object sender, System.EventArgs e) {
	    TestConnection();
	}

	/// <summary>
	/// Tests the connection in a dialog
	/// </summary>
	internal void TestConnection() {
	    try {
		// Throws InvalidCastException if the component is not a ProFTPConnection; the catch below
		// reports it.
		ProFTPConnection thisClient = (ProFTPConnection) component;
                // The current values are saved so they can be put back after the forced settings
                // below.
                bool eventsEnabled = thisClient.EventsEnabled;
		bool useGuiThread = thisClient.UseGuiThreadIfAvailable;
		// Events are turned on and set to prefer the GUI thread while the dialog is open.
		thisClient.EventsEnabled = true;
		thisClient.UseGuiThreadIfAvailable = true;
		Form form = new c.TestConnectionDialog(thisClient);
		form.ShowDialog();

		form.Dispose();

                thisClient.EventsEnabled = eventsEnabled;
                thisClient.UseGuiThreadIfAvailable = useGuiThread;
	    }
	    catch (Exception e) {
		MessageBox.Show(e.GetType().FullName + ": " + e.Message + "\n" + e.StackTrace);
	    }
	}
    }
}
