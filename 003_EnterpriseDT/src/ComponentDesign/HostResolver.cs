/*
 * Design-time editors and dialogs for the FTP components. A drop-down editor lists the host
 * container's components that have a Click event of type EventHandler, grouped by type in a tree,
 * and returns the leaf the user picks. A modal editor edits a connection password. A SOCKS
 * settings dialog builds a new SocksContext from its controls when it closes with OK. A designer
 * verb collection supplies a tester form that drops the command log for SFTP and SCP, and adds a
 * certificate manager verb.
 */
using System;using System.ComponentModel;using System.Drawing;
namespace ComponentDesign{using System.Collections;using System.Drawing.Design;using System.Windows.Forms;using System.Windows.Forms.Design;
[System.Obsolete("This component is no longer supported.")]
internal class ComponentSelectorEditor:UITypeEditor{private static TreeNode initialNode;
public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context){return UITypeEditorEditStyle.DropDown;}
/// <summary>
/// The editor service comes from the tree's Tag, which EditValue stores before calling
/// DropDownControl.
/// </summary>
private void OnAfterSelect(object sender,TreeViewEventArgs e){if(sender is TreeView){
// The drop-down closes only when the user picks a component or "(none)" node other than the one preselected on opening.
// This lets the initial selection stand without dismissing the list at once.
TreeView tree=(TreeView)sender;if(tree.SelectedNode!=initialNode&&tree.SelectedNode!=null&&tree.SelectedNode.Nodes.Count==0)((IWindowsFormsEditorService)tree.Tag).CloseDropDown();}}
/// <summary>
/// Groups by short type name and keeps only components whose Click handler type is exactly
/// EventHandler. For example, two Buttons and one MenuItem give keys "Button" with two entries and
/// "MenuItem" with one. Hashtable order is arbitrary; the tree's Sorted flag orders the groups.
/// </summary>
public Hashtable GetClickableComponentsByType(object host){ComponentCollection components=((System.ComponentModel.Design.IDesignerHost)host).Container.Components;
Hashtable result=new Hashtable();foreach(object component in components){System.Reflection.EventInfo clickEvent=component.GetType().GetEvent("Click");
if(clickEvent!=null&&clickEvent.EventHandlerType==typeof(EventHandler)){string typeName=component.GetType().Name;if(!result.ContainsKey(typeName))
result[typeName]=new ArrayList();((ArrayList)result[typeName]).Add(component);}}return result;}
public override object EditValue(ITypeDescriptorContext context,IServiceProvider provider,object value){try{TreeView tree=new TreeView();
tree.Sorted=true;tree.BorderStyle=BorderStyle.None;Hashtable groups=GetClickableComponentsByType(((Component)context.Instance).Container);
// The "(none)" node has no Tag, so picking it turns the result into null. It stays selected unless
// a later leaf matches the current value. Group labels get an "s" suffix, such as "Buttons".
tree.SelectedNode=tree.Nodes.Add("(none)");IWindowsFormsEditorService editorService;foreach(string typeName in groups.Keys){TreeNode groupNode=
new TreeNode(typeName+"s");foreach(Component component in (ArrayList)groups[typeName]){TreeNode node=new TreeNode(component.Site.Name);
// A control with text shows as "name: text", for example "button1: OK". Other components show only
// their site name.
if(component is Control&&((Control)component).Text!=null&&((Control)component).Text!="")node.Text+=": "+((Control)component).Text;node.Tag=component;
// The current value is matched by reference. The node chosen here becomes initialNode after all
// groups are built.
groupNode.Nodes.Add(node);if(value==component)tree.SelectedNode=node;}tree.Nodes.Add(groupNode);}initialNode=tree.SelectedNode;tree.ExpandAll();tree.AfterSelect+=new TreeViewEventHandler(OnAfterSelect);
tree.Height=200;editorService=(IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));tree.Tag=editorService;
// DropDownControl blocks until the list closes. Only a leaf node changes the result, so a selected
// group node leaves the value as it was.
editorService.DropDownControl(tree);if(tree.SelectedNode!=null&&tree.SelectedNode.Nodes.Count==0)if(tree.SelectedNode.Tag==null)value=null;else value=tree.SelectedNode.Tag;}
catch(Exception ex){System.Windows.Forms.MessageBox.Show(ex.Message);}return value;}}}
namespace PasswordDesign {
using System.Drawing.Design;using System.Windows.Forms;using System.ComponentModel.Design;
using System.Diagnostics;using EnterpriseDT.Net.Ftp;

/// <summary>
/// Enables the display of a UI-based editor for the Password property.
/// </summary>
[Obsolete("This component is no longer supported.")]
class PasswordEditor : UITypeEditor {

	/// <summary>
	/// Get the edit style of the display of the password form.
	/// </summary>
	/// <param name="context">Not used.</param>
	/// <returns>A constant indicating the edit style.</returns>
	public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext 
		context) {
		// Modal makes the designer call EditValue, which shows its own dialog rather than a
		// drop-down.
		return UITypeEditorEditStyle.Modal;
	}

	/// <summary>
	/// Edits the value of the specified object using the editor style 
	/// indicated by GetEditStyle.
	/// </summary>
	/// <param name="context">The context of the edit.</param>
	/// <param name="provider">The provider this editor can use for obtaining 
	/// services.</param>
	/// <param name="value">The object to edit.</param>
	/// <returns>The new value of the object. If the value of the object has 
	/// not changed, this should return the same object it was passed.</returns>
	public override object EditValue(ITypeDescriptorContext context, 
		IServiceProvider provider, object value) {
		
		try { 
			// The dialog is prefilled from an FTPConnection directly or from the connection inside
			// a ConnectionWrapper. Any other instance type leaves it blank.
			PasswordDialog f = new PasswordDialog();

			if (context.Instance is FTPConnection)
				f.Password = ((FTPConnection)context.Instance).Password;
			else if (context.Instance is ConnectionWrapper)
				f.Password = ((ConnectionWrapper)context.Instance).
					GetConnection().Password;	

			f.Text = "Password";
			// Only OK replaces the value; any other result returns the value passed in.
			if (f.ShowDialog() == DialogResult.OK)
				value = f.Password;

		} catch (Exception x) {
			// On error the message is shown and the original value is returned.
			MessageBox.Show(x.Message); }
		
		return value;
	}
}}
namespace ProxyDesign {
using System.Diagnostics;using System.ComponentModel.Design;using System.ComponentModel;using System.Drawing.Design;using System.Drawing;
using System.Collections;using System.Windows.Forms;using System.Configuration;using System;using EnterpriseDT.Util.Socks;using System.Text;
[Obsolete("This component is no longer supported.")]
internal class ProxySettingsForm:Form{private TabPage socks4Tab;private TabPage socks5Tab;private Button okButton,cancelButton;private Panel choicePanel;
private RadioButton socks5RadioButton,socks4RadioButton;private Label typeLabel;private CheckBox proxyResolutionCheckBox;private TextBox socks4UserNameTextBox;private Label socks4UserNameLabel;
private TextBox socks5UserNameTextBox;private Label socks5UserNameLabel;private CheckBox passwordAuthCheckBox,nullAuthCheckBox;private TextBox socks5PasswordTextBox;private Label socks5PasswordLabel;private TabControl tabControl;
private TextBox portTextBox;private Label portLabel;private TextBox addressTextBox;private Label addressLabel;private TextBox internetAddressTextBox;private Label internetAddressLabel;private System.ComponentModel.Container components;
public ProxySettingsForm(){InitializeComponent();}
/// <summary>
/// Copies an existing context into the controls; a null proxy address becomes empty text.
/// </summary>
public ProxySettingsForm(SocksContext context) {this.InitializeComponent();
addressTextBox.Text=context.ProxyAddress==null?"":context.ProxyAddress.ToString();
portTextBox.Text=context.ProxyPort.ToString();internetAddressTextBox.Text=context.PublicProxyAddress.ToString();
if(context is Socks4Context) {Socks4Context socks4 = (Socks4Context) context;

// The checkbox is the inverse of UseClientNameResolution.
socks4RadioButton.Checked=true;socks4UserNameTextBox.Text=socks4.UserName;proxyResolutionCheckBox.Checked=!socks4.UseClientNameResolution;
} else if(context is Socks5Context) {
// Both boxes start unchecked, overriding the designer defaults, so only methods present in
// AuthMethods end up ticked. If several username/password methods exist, the last one's
// credentials stay in the text boxes.
Socks5Context socks5 = (Socks5Context) context;socks5RadioButton.Checked=true;nullAuthCheckBox.Checked=false;passwordAuthCheckBox.Checked=false;
foreach(Socks5AuthMethod method in socks5.AuthMethods){if(method is Socks5NoAuthMethod)nullAuthCheckBox.Checked=true;
else if(method is Socks5UserNamePasswordAuthMethod) {
Socks5UserNamePasswordAuthMethod userPass=(Socks5UserNamePasswordAuthMethod)method;
passwordAuthCheckBox.Checked=true;socks5UserNameTextBox.Text=userPass.UserName;socks5PasswordTextBox.Text=userPass.Password;}
}}}
protected override void Dispose(bool disposing){if (disposing&&components!=null){components.Dispose();}base.Dispose(disposing);}
private void InitializeComponent(){
System.Resources.ResourceManager resources=new System.Resources.ResourceManager(typeof(ProxySettingsForm));
tabControl=new TabControl();socks4Tab=new TabPage();proxyResolutionCheckBox=new CheckBox();socks4UserNameTextBox=new TextBox();
socks4UserNameLabel=new Label();socks5Tab=new TabPage();socks5PasswordTextBox=new TextBox();socks5PasswordLabel=new Label();
socks5UserNameTextBox=new TextBox();socks5UserNameLabel=new Label();passwordAuthCheckBox=new CheckBox();nullAuthCheckBox=new CheckBox();okButton=new Button();
cancelButton=new Button();choicePanel=new Panel();internetAddressTextBox=new TextBox();internetAddressLabel=new Label();
portTextBox=new TextBox();portLabel=new Label();addressTextBox=new TextBox();addressLabel=new Label();
socks4RadioButton=new RadioButton();socks5RadioButton=new RadioButton();typeLabel=new Label();tabControl.SuspendLayout();
socks4Tab.SuspendLayout();socks5Tab.SuspendLayout();choicePanel.SuspendLayout();SuspendLayout();
tabControl.Anchor=((AnchorStyles)(((AnchorStyles.Top|AnchorStyles.Bottom)|AnchorStyles.Left)|AnchorStyles.Right));
tabControl.Appearance=TabAppearance.FlatButtons;tabControl.Controls.Add(socks4Tab);tabControl.Controls.Add(socks5Tab);
tabControl.Location=new Point(16,128);tabControl.Name="tabControl";tabControl.SelectedIndex=0;
tabControl.Size=new Size(290,144);tabControl.TabIndex=2;socks4Tab.Controls.Add(proxyResolutionCheckBox);
socks4Tab.Controls.Add(socks4UserNameTextBox);socks4Tab.Controls.Add(socks4UserNameLabel);socks4Tab.Location=new Point(4,25);
socks4Tab.Name="socks4Tab";socks4Tab.Size=new Size(282,115);socks4Tab.TabIndex=0;socks4Tab.Text="SOCKS 4/4A";
proxyResolutionCheckBox.Anchor=((AnchorStyles)((AnchorStyles.Top|AnchorStyles.Left)|AnchorStyles.Right));
proxyResolutionCheckBox.Checked=true;proxyResolutionCheckBox.CheckState=CheckState.Checked;proxyResolutionCheckBox.Location=new Point(4,68);
proxyResolutionCheckBox.Name="proxyResolutionCheckBox";proxyResolutionCheckBox.Size=new Size(273,32);proxyResolutionCheckBox.TabIndex=3;
proxyResolutionCheckBox.Text="&Resolve server name on proxy (SOCKS4A only)";socks4UserNameTextBox.Location=new Point(4,32);
socks4UserNameTextBox.Name="socks4UserNameTextBox";socks4UserNameTextBox.TabIndex=2;socks4UserNameTextBox.Text="";socks4UserNameLabel.Location=new Point(4,16);
socks4UserNameLabel.Name="socks4UserNameLabel";socks4UserNameLabel.Size=new Size(104,23);socks4UserNameLabel.TabIndex=1;
socks4UserNameLabel.Text="&User Name";socks5Tab.Controls.Add(socks5PasswordTextBox);socks5Tab.Controls.Add(socks5PasswordLabel);
socks5Tab.Controls.Add(socks5UserNameTextBox);socks5Tab.Controls.Add(socks5UserNameLabel);socks5Tab.Controls.Add(passwordAuthCheckBox);
socks5Tab.Controls.Add(nullAuthCheckBox);socks5Tab.Location=new Point(4,25);
socks5Tab.Name="socks5Tab";socks5Tab.Size=new Size(282,115);socks5Tab.TabIndex=1;socks5Tab.Text="SOCKS 5";
socks5PasswordTextBox.Location=new Point(124,86);socks5PasswordTextBox.Name="socks5PasswordTextBox";socks5PasswordTextBox.PasswordChar='*';
socks5PasswordTextBox.Size=new Size(82,20);socks5PasswordTextBox.TabIndex=9;socks5PasswordTextBox.Text="";socks5PasswordLabel.Location=new Point(123,72);
socks5PasswordLabel.Name="socks5PasswordLabel";socks5PasswordLabel.Size=new Size(104,23);socks5PasswordLabel.TabIndex=7;
socks5PasswordLabel.Text="P&assword";socks5UserNameTextBox.Location=new Point(32,86);socks5UserNameTextBox.Name="socks5UserNameTextBox";
socks5UserNameTextBox.Size=new Size(82,20);socks5UserNameTextBox.TabIndex=8;socks5UserNameTextBox.Text="";socks5UserNameLabel.Location=new Point(32,72);
socks5UserNameLabel.Name="socks5UserNameLabel";socks5UserNameLabel.Size=new Size(85,23);socks5UserNameLabel.TabIndex=6;
socks5UserNameLabel.Text="User &Name";passwordAuthCheckBox.Checked=true;passwordAuthCheckBox.CheckState=CheckState.Checked;
passwordAuthCheckBox.Location=new Point(4,46);passwordAuthCheckBox.Name="passwordAuthCheckBox";passwordAuthCheckBox.Size=new Size(192,24);
passwordAuthCheckBox.TabIndex=5;passwordAuthCheckBox.Text="Allow &Password authentication";passwordAuthCheckBox.CheckedChanged+=new EventHandler(OnPasswordAuthChanged);
nullAuthCheckBox.Checked=true;nullAuthCheckBox.CheckState=CheckState.Checked;nullAuthCheckBox.Location=new Point(4,13);
nullAuthCheckBox.Name="nullAuthCheckBox";nullAuthCheckBox.Size=new Size(168,24);nullAuthCheckBox.TabIndex=4;
nullAuthCheckBox.Text="Allow &Null authentication";okButton.Anchor=((AnchorStyles)(AnchorStyles.Bottom|AnchorStyles.Right));
okButton.DialogResult=DialogResult.OK;okButton.Location=new Point(146,274);okButton.Name="okButton";
okButton.TabIndex=3;okButton.Text="OK";cancelButton.Anchor=((AnchorStyles)(AnchorStyles.Bottom|AnchorStyles.Right));
cancelButton.DialogResult=DialogResult.Cancel;cancelButton.Location=new Point(226,274);cancelButton.Name="cancelButton";
cancelButton.TabIndex=4;cancelButton.Text="Cancel";choicePanel.Anchor=((AnchorStyles)((AnchorStyles.Top|AnchorStyles.Left)|AnchorStyles.Right));
choicePanel.Controls.Add(internetAddressTextBox);choicePanel.Controls.Add(internetAddressLabel);choicePanel.Controls.Add(portTextBox);
choicePanel.Controls.Add(portLabel);choicePanel.Controls.Add(addressTextBox);choicePanel.Controls.Add(addressLabel);
choicePanel.Controls.Add(socks4RadioButton);choicePanel.Controls.Add(socks5RadioButton);choicePanel.Controls.Add(typeLabel);
choicePanel.Location=new Point(16,16);choicePanel.Name="choicePanel";choicePanel.Size=new Size(290,144);
choicePanel.TabIndex=1;internetAddressTextBox.Location=new Point(8,120);internetAddressTextBox.Name="internetAddressTextBox";
internetAddressTextBox.Size=new Size(176,20);internetAddressTextBox.TabIndex=9;internetAddressTextBox.Text="";internetAddressLabel.Location=new Point(8,104);
internetAddressLabel.Name="internetAddressLabel";internetAddressLabel.Size=new Size(192,40);internetAddressLabel.TabIndex=8;
internetAddressLabel.Text="Proxy Address on &Internet (optional)";portTextBox.Location=new Point(200,72);
portTextBox.Name="portTextBox";portTextBox.Size=new Size(72,20);portTextBox.TabIndex=7;portTextBox.Text="1080";
portLabel.Location=new Point(200,56);portLabel.Name="portLabel";portLabel.Size=new Size(80,23);
portLabel.TabIndex=5;portLabel.Text="Proxy &Port";addressTextBox.Location=new Point(8,72);
addressTextBox.Name="addressTextBox";addressTextBox.Size=new Size(176,20);addressTextBox.TabIndex=6;
addressTextBox.Text="";addressLabel.Location=new Point(8,56);addressLabel.Name="addressLabel";addressLabel.Size=new Size(128,23);
addressLabel.TabIndex=4;addressLabel.Text="Proxy Address on &LAN";socks4RadioButton.Checked=true;
socks4RadioButton.Location=new Point(16,24);socks4RadioButton.Name="socks4RadioButton";socks4RadioButton.Size=new Size(96,24);
socks4RadioButton.TabIndex=2;socks4RadioButton.TabStop=true;socks4RadioButton.Text="SOCKS &4/4A";
socks4RadioButton.CheckedChanged+=new EventHandler(OnTypeChanged);socks5RadioButton.Location=new Point(120,24);
socks5RadioButton.Name="socks5RadioButton";socks5RadioButton.TabIndex=3;socks5RadioButton.Text="SOCKS &5";socks5RadioButton.CheckedChanged+=new EventHandler(OnTypeChanged);
typeLabel.Location=new Point(8,8);typeLabel.Name="typeLabel";typeLabel.Size=new Size(120,23);
typeLabel.TabIndex=1;typeLabel.Text="Type of SOCKS Proxy:";AcceptButton=okButton;
AutoScaleBaseSize=new Size(5,13);CancelButton=cancelButton;ClientSize=new Size(322,312);Controls.Add(cancelButton);
Controls.Add(okButton);Controls.Add(tabControl);Controls.Add(choicePanel);FormBorderStyle=FormBorderStyle.FixedDialog;
this.Icon=(Icon)(resources.GetObject("$this.Icon"));Name="ProxySettingsForm";StartPosition=FormStartPosition.CenterParent;
Text="Obsolete. Use ProxySettings";Closing+=new System.ComponentModel.CancelEventHandler(ProxySettingsForm_Closing);
Load+=new EventHandler(ProxySettingsForm_Load);tabControl.ResumeLayout(false);socks4Tab.ResumeLayout(false);
socks5Tab.ResumeLayout(false);choicePanel.ResumeLayout(false);ResumeLayout(false);}
/// <summary>
/// The panel (y 16 to 160) overlaps the tab control (from y 128), so it is raised to stay above the
/// tab headers.
/// </summary>
private void ProxySettingsForm_Load(object sender,EventArgs e){choicePanel.BringToFront();}
/// <summary>
/// Keeps the visible tab in step with the chosen SOCKS version.
/// </summary>
private void OnTypeChanged(object sender,EventArgs e){if(socks4RadioButton.Checked)tabControl.SelectedTab=socks4Tab;else tabControl.SelectedTab=socks5Tab;}
/// <summary>
/// Username and password fields are editable only while password authentication is allowed.
/// </summary>
private void OnPasswordAuthChanged(object sender,EventArgs e){socks5UserNameTextBox.Enabled=socks5PasswordTextBox.Enabled=passwordAuthCheckBox.Checked;}
private void ProxySettingsForm_Closing(object sender,System.ComponentModel.CancelEventArgs e) { 
// Validation runs only for an OK close. Cancel leaves ProxySettings unchanged.
if (DialogResult == DialogResult.OK) {	SocksContext newContext; 

if(socks4RadioButton.Checked)newContext=new Socks4Context();else newContext=new Socks5Context();
SocksContext c = newContext;
// A resolution failure only shows a message. The null check below is what cancels the close.
try {c.ProxyAddress=HostResolver.ResolveAddress(addressTextBox.Text);}catch(Exception){
MessageBox.Show("Could not resolve address, "+addressTextBox.Text);}
if(c.ProxyAddress==null){MessageBox.Show(this,"Could not parse LAN address, "+addressTextBox.Text);
// A non-numeric port such as "abc" throws, cancels the close and keeps the form open; the
// exception text is shown as the box caption.
e.Cancel=true;return;}try{c.ProxyPort=int.Parse(portTextBox.Text);}catch(Exception x){
MessageBox.Show(this,"Could not parse port number.",x.Message);e.Cancel=true;return;}
// The public address is stored as raw text without checking.
c.PublicProxyAddress=internetAddressTextBox.Text;if(c is Socks4Context){Socks4Context socks4 = (Socks4Context) c;

socks4.UserName=socks4UserNameTextBox.Text;socks4.UseClientNameResolution=!proxyResolutionCheckBox.Checked;}else {

// No-auth is added before username/password, so the list order follows that sequence.
Socks5Context socks5=(Socks5Context) c;if(nullAuthCheckBox.Checked)socks5.AuthMethods.Add(new Socks5NoAuthMethod());
if(passwordAuthCheckBox.Checked)socks5.AuthMethods.Add(new Socks5UserNamePasswordAuthMethod(socks5UserNameTextBox.Text,socks5PasswordTextBox.Text));
if(socks5.AuthMethods.Count==0){MessageBox.Show(this,"Please select at least one authentication method.");
// The result is stored only after every check passes.
e.Cancel=true;return;}}proxySettings=c;}}
/// <summary>
/// Null until the form has closed once with OK and valid input.
/// </summary>
public SocksContext ProxySettings {get{return proxySettings;}}
private EnterpriseDT.Util.Socks.SocksContext proxySettings;
}}
namespace SecureFtpDesign {
using System.Diagnostics;using EnterpriseDT.Net.Ftp;using System.CodeDom;using System.Collections;using System;
using FtpTester;
/// <summary>
/// Tester form for a secure connection; SFTP and SCP have no command log.
/// </summary>
[Obsolete("This component is no longer supported.")]
class SftpOptionsForm : FtpTesterForm {
	/// <summary>
	/// Create the form.
	/// </summary>
	public SftpOptionsForm(SecureFTPConnection c) : base(c) {
		// SFTP and SCP connections lose the command log tab; other protocols keep it.
		if (c.Protocol==FileTransferProtocol.SFTP ||
			c.Protocol==FileTransferProtocol.SCP) {
			LogTabs.TabPages.Remove(CommandLogTab);
		}
	}
}
}
namespace FtpComponentDesign {
using System.Diagnostics;using System.ComponentModel.Design;using System.ComponentModel;using System.Collections;using EnterpriseDT.Util;
using System.Windows.Forms;using System;using EnterpriseDT.Net.Ftp;using System.Drawing;
using SecureFtpDesign;
[Obsolete("This component is no longer supported.")]
internal class SecureFtpComponentDesigner:global::DesignerVerbCollection{
/// <summary>
/// A fixed set identifier shared by all designer instances, so the certificate manager command
/// keeps a stable identity.
/// </summary>
public static Guid CertificateManagerCommandSetId=new Guid("{4959F052-59DB-4e94-8244-799BBBBC9359}");
public static CommandID CertificateManagerCommand=new CommandID(CertificateManagerCommandSetId,1);
/// <summary>
/// Adds the certificate manager verb to the verb collection of the base class.
/// </summary>
internal SecureFtpComponentDesigner(IComponent component):base(component){verbs.Add(new DesignerVerb("Certificate Manager",new EventHandler(OnCertificateManager),CertificateManagerCommand));}
/// <summary>
/// The cast assumes the connection is a SecureFTPConnection; any other type throws.
/// </summary>
protected override Form CreateOptionsForm(ExFTPConnection c) {return new SftpOptionsForm((SecureFTPConnection) c);}
private void OnCertificateManager(object sender,EventArgs e){ShowCertificateManager();}
/// <summary>
/// The dialog is disposed after it closes. Failures show the exception type, message and stack
/// trace.
/// </summary>
private void ShowCertificateManager(){try{EnterpriseDT.Net.Ftp.Design.CertForm f = new EnterpriseDT.Net.Ftp.Design.CertForm();
f.ShowDialog();f.Dispose();}catch(Exception x){MessageBox.Show(x.GetType().FullName+": "+x.Message+"\n"+x.StackTrace);}}}
}
