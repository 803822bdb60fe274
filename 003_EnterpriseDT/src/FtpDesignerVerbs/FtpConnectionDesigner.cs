/*
 * Supplies a design-time menu for an FTP connection component with two verbs. One verb opens a
 * certificate manager dialog. The other opens a connection-events dialog bound to the component.
 * The constructor builds the verb collection once. Testing switches on the component's events and
 * GUI-thread dispatch for the dialog, then puts the previous values back. An exception in either
 * action is shown in a message box instead of reaching the designer host.
 */
namespace FtpDesignerVerbs;

using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;

/// <summary>
/// Provides the designer verbs of the FTP connection component.
/// </summary>
internal class FtpConnectionDesigner
{
    /// <summary>
    /// TestConnection casts this to ProFTPConnection, so a component of any other type fails there
    /// and ends in the error message box.
    /// </summary>
    private IComponent component;

    private DesignerVerbCollection verbs;

    // for commands available, from the context menu (for example)
    public static Guid TestConnectionGuid = new Guid("{4ACA1276-3D70-4df4-B0FD-1DAEA478A2E4}");
    public static Guid CertificateGuid = new Guid("{4959F052-59DB-4e94-8244-799BBBBC9359}");
    /// <summary>
    /// Each verb is tied to its own command GUID, with IDs 0 and 1, so a host can look the commands
    /// up by CommandID.
    /// </summary>
    public static CommandID TestConnectionCommand = new CommandID(TestConnectionGuid, 0);

    public static CommandID CertificateCommand = new CommandID(CertificateGuid, 1);

    internal FtpConnectionDesigner(IComponent component)
    {
        this.component = component;

        // Built once here, so Verbs returns this same instance on every call.
        verbs = new DesignerVerbCollection(new DesignerVerb[]{new DesignerVerb("Test Connection", new EventHandler(OnTestConnection), TestConnectionCommand), new DesignerVerb("Certificate Manager", new EventHandler(OnCertificateManager), CertificateCommand)});
    }

    /// <summary>
    /// Returns the collection of verbs for this designer
    /// </summary>
    public DesignerVerbCollection Verbs()
    {
        return verbs;
    }

    /// <summary>
    /// Shows the certificate manager
    /// </summary>
    private void OnCertificateManager(object sender, EventArgs e)
    {
        ShowCertificateManager();
    }

    private void ShowCertificateManager()
    {
        try
        {
            CertificateManagerDialogs.CertificateManagerDialog dlg = new CertificateManagerDialogs.CertificateManagerDialog();
            // The dialog is modal, so Dispose runs only after the user closes it.
            dlg.ShowDialog();
            dlg.Dispose();
        }
        catch (Exception ex)
        {
            // Shows the exception's full type name, message and stack trace to the user.
            MessageBox.Show(ex.GetType().FullName + ": " + ex.Message + "\n" + ex.StackTrace);
        }
    }

    /// <summary>
    /// Tests the connection
    /// </summary>
    private void OnTestConnection(object sender, EventArgs e)
    {
        TestConnection();
    }

    internal void TestConnection()
    {
        try
        {
            EnterpriseDT.Net.Ftp.Pro.ProFTPConnection pc = (EnterpriseDT.Net.Ftp.Pro.ProFTPConnection)component;
            // The current settings are saved so they can be restored once the dialog closes.
            bool eventsEnabled = pc.EventsEnabled;
            bool useGUIthread = pc.UseGuiThreadIfAvailable;
            pc.EventsEnabled = true;
            pc.UseGuiThreadIfAvailable = true;


            ConnectionEventsDialogs.ConnectionEventsDialog dlg = new ConnectionEventsDialogs.ConnectionEventsDialog(pc);

            dlg.ShowDialog();
            dlg.Dispose();
            // This line is reached only if nothing above has thrown; the catch block does not
            // restore the settings.
            pc.EventsEnabled = eventsEnabled;
            pc.UseGuiThreadIfAvailable = useGUIthread;
        }
        catch (Exception ex)
        {
            MessageBox.Show(ex.GetType().FullName + ": " + ex.Message + "\n" + ex.StackTrace);
        }
    }
}
