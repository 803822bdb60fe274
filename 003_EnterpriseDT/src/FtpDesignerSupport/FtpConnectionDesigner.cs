/*
 * Exposes three design-time verbs for a component, each tied to a fixed CommandID, and handed to
 * the host through GetConnectionVerbs. Load and Save cast the component to ExFTPConnection and
 * read or write its properties through a file chosen in a dialog with an .ftp filter, showing any
 * error in a message box. TestConnection shows a modal connection form returned by
 * CreateConnectionForm. Around that form it saves four connection settings, forces events and
 * GUI-thread use on, and writes the saved values back afterwards.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Reflection;
using System.Windows.Forms;
using EnterpriseDT.Net.Ftp;

namespace FtpDesignerSupport
{
	[Obsolete("This component is no longer supported.")]
	internal class FtpConnectionDesigner
	{
		/// <summary>
		/// Set once by the constructor; Load, Save and TestConnection each cast it to
		/// ExFTPConnection, so a component of any other type makes those casts throw
		/// InvalidCastException.
		/// </summary>
		protected IComponent connectionComponent;

		/// <summary>
		/// Each command pairs its own Guid with command number 0, so the three CommandIDs differ
		/// only by Guid.
		/// </summary>
		public static Guid	TestConnectionGuid	 = new Guid("{4ACA1276-3D70-4df4-B0FD-1DAEA478A2E4}");
		public static CommandID TestConnectionCommand = new CommandID(TestConnectionGuid, 0);

		public static Guid	LoadPropertiesGuid	= new Guid("{DDF496F4-F1CC-4a88-B3CF-3E3C0FB31788}");
		public static CommandID LoadPropertiesCommand = new CommandID(LoadPropertiesGuid, 0);

		public static Guid	SavePropertiesGuid		= new Guid("{B6A8436C-FFF4-477a-B3E2-430E0FD71AB5}");
		public static CommandID SavePropertiesCommand = new CommandID(SavePropertiesGuid, 0);

		/// <summary>
		/// Built once in the constructor and returned as the same instance on every
		/// GetConnectionVerbs call, so changes a caller makes to it are seen by later callers.
		/// </summary>
		protected DesignerVerbCollection ConnectionVerbs;

		internal FtpConnectionDesigner(IComponent component)
		{
			connectionComponent = component;

			ConnectionVerbs = new DesignerVerbCollection();
			ConnectionVerbs.Add(new DesignerVerb(
							   "Test Connection",
							   new EventHandler(OnTestConnection),
							   TestConnectionCommand));
			ConnectionVerbs.Add(new DesignerVerb(
							   "Load Properties",
							   new EventHandler(OnLoadProperties),
							   LoadPropertiesCommand));
			ConnectionVerbs.Add(new DesignerVerb(
							   "Save Properties",
							   new EventHandler(OnSaveProperties),
							   SavePropertiesCommand));
		}

		public DesignerVerbCollection GetConnectionVerbs()
		{
			return ConnectionVerbs;
		}

		private void OnTestConnection(object sender, EventArgs e)
		{
			TestConnection();
		}

		private void OnLoadProperties(object sender, EventArgs e)
		{
			// The cast and dialog setup sit outside the try, so only exceptions from Load reach
			// the error box; cancelling the dialog leaves the connection untouched.
			ExFTPConnection connection = (ExFTPConnection) connectionComponent;

			OpenFileDialog openFileDialog = new OpenFileDialog();
			openFileDialog.CheckFileExists = true;
			openFileDialog.DefaultExt = "ftp";
			openFileDialog.Filter = "FTP Files (*.ftp)|*.ftp|All Files (*.*)|*.*";
			openFileDialog.Title = "Load FTP Connection Properties";
			if (openFileDialog.ShowDialog() == DialogResult.OK)
			{
				try
				{
					connection.Load(openFileDialog.FileName);
				}
				catch (Exception ex)
				{
					MessageBox.Show(
						ex.Message, "FTP Load Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
		}

		private void OnSaveProperties(object sender, EventArgs e)
		{
			ExFTPConnection connection = (ExFTPConnection) connectionComponent;

			SaveFileDialog saveFileDialog	= new SaveFileDialog();
			// OverwritePrompt asks before replacing an existing file, and DefaultExt adds .ftp
			// when the typed name has no extension.
			saveFileDialog.CheckPathExists	= true;
			saveFileDialog.DefaultExt = "ftp";
			saveFileDialog.Filter = "FTP Files (*.ftp)|*.ftp|All Files (*.*)|*.*";
			saveFileDialog.OverwritePrompt	= true;
			saveFileDialog.ShowHelp = false;
			saveFileDialog.Title = "Save FTP Connection Properties";
			saveFileDialog.ValidateNames = true;
			if (saveFileDialog.ShowDialog() == DialogResult.OK)
			{
				try
				{
					connection.Save(saveFileDialog.FileName);
				}
				catch (Exception ex)
				{
					MessageBox.Show(
						ex.Message, "FTP Save Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
		}

		/// <summary>
		/// Virtual so a subclass can supply another form; TestConnection shows whatever is returned
		/// modally and disposes it when the dialog closes.
		/// </summary>
		protected virtual Form CreateConnectionForm(ExFTPConnection connection)
		{
			return new ConnectionPropertiesForms.ConnectionPropertiesForm(connection);
		}

		internal void TestConnection()
		{
			try
			{
				ExFTPConnection connection = (ExFTPConnection) connectionComponent;

				// These four values are snapshotted because the form may change them; the test
				// writes them back afterwards so the component keeps its design-time settings,
				// though an exception from the form skips the restore.
				bool eventsEnabled = connection.EventsEnabled;
				bool useGuiThread = connection.UseGuiThreadIfAvailable;

				string serverDirectory = connection.ServerDirectory;
				string localDirectory = connection.LocalDirectory;

				connection.EventsEnabled = true;
				connection.UseGuiThreadIfAvailable = true;

				Form frm = CreateConnectionForm(connection);
				frm.ShowDialog();
				frm.Dispose();

				connection.ServerDirectory = serverDirectory;
				connection.LocalDirectory = localDirectory;
				connection.EventsEnabled = eventsEnabled;
				connection.UseGuiThreadIfAvailable = useGuiThread;
			}
			catch (TargetInvocationException ex)
			{
				Exception inner = ex.InnerException;
				MessageBox.Show(inner.GetType().FullName + ": " + inner.Message + "\n" + inner.StackTrace);
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.GetType().FullName + ": " + ex.Message + "\n" + ex.StackTrace);
			}
		}
	}
}
