/*
 * Dialog for building a SOCKS proxy configuration. The context constructor copies an existing
 * SocksContext into the controls, and the radio buttons switch the tab page between SOCKS 4/4A and
 * SOCKS 5 options. When the dialog closes with OK, the Closing handler builds a new Socks4Context
 * or Socks5Context from the controls, checking address, port and, for SOCKS 5, that at least one
 * auth method is selected; a failed check cancels the close so the user can correct the input. The
 * result is read through ProxySettings, which is null until an OK close succeeds.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Resources;

namespace ProxySettingsUI
{
	[Obsolete("This component is no longer supported.")]
	internal class ProxySettingsForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.TabPage socks4Tab;
		private System.Windows.Forms.TabPage socks5Tab;
		private System.Windows.Forms.Button okButton;
		private System.Windows.Forms.Button cancelButton;
		private System.Windows.Forms.Panel choicePanel;
		private System.Windows.Forms.RadioButton socks5RadioButton;
		private System.Windows.Forms.RadioButton socks4RadioButton;
		private System.Windows.Forms.Label typeLabel;
		private System.Windows.Forms.CheckBox proxyResolutionCheckBox;
		private System.Windows.Forms.TextBox socks4UserNameTextBox;
		private System.Windows.Forms.Label socks4UserNameLabel;
		private System.Windows.Forms.TextBox socks5UserNameTextBox;
		private System.Windows.Forms.Label socks5UserNameLabel;
		private System.Windows.Forms.CheckBox passwordAuthCheckBox;
		private System.Windows.Forms.CheckBox nullAuthCheckBox;
		private System.Windows.Forms.TextBox socks5PasswordTextBox;
		private System.Windows.Forms.Label socks5PasswordLabel;
		private System.Windows.Forms.TabControl tabControl;
		private System.Windows.Forms.TextBox portTextBox;
		private System.Windows.Forms.Label portLabel;
		private System.Windows.Forms.TextBox addressTextBox;
		private System.Windows.Forms.Label addressLabel;
		private System.Windows.Forms.TextBox internetAddressTextBox;
		private System.Windows.Forms.Label internetAddressLabel;
		private System.ComponentModel.Container components;
		/// <summary>
		/// Holds a freshly built context, not the one passed to the constructor, and is set only in
		/// the Closing handler.
		/// </summary>
		private EnterpriseDT.Util.Socks.SocksContext proxySettings;

		/// <summary>
		/// Starts from the designer defaults: SOCKS 4 selected, port 1080, both SOCKS 5 auth boxes
		/// checked.
		/// </summary>
		public ProxySettingsForm()
		{
			InitializeComponent();
		}

		public ProxySettingsForm(EnterpriseDT.Util.Socks.SocksContext context)
		{
			InitializeComponent();

			this.addressTextBox.Text	= context.ProxyAddress != null ? context.ProxyAddress.ToString() : "";
			this.portTextBox.Text	= context.ProxyPort.ToString();
			// PublicProxyAddress is optional, so a context with no public address leaves
			// the box empty.
			this.internetAddressTextBox.Text	= context.PublicProxyAddress != null ? context.PublicProxyAddress.ToString() : "";

			if (context is EnterpriseDT.Util.Socks.Socks4Context)
			{
				EnterpriseDT.Util.Socks.Socks4Context s4 =
					(EnterpriseDT.Util.Socks.Socks4Context) context;
				this.socks4RadioButton.Checked				= true;
				this.socks4UserNameTextBox.Text				= s4.UserName;
				// The box means resolve on the proxy, the inverse of UseClientNameResolution, so
				// it is negated here and negated back when saving.
				this.proxyResolutionCheckBox.Checked	= ! s4.UseClientNameResolution;
			}
			else if (context is EnterpriseDT.Util.Socks.Socks5Context)
			{
				EnterpriseDT.Util.Socks.Socks5Context s5 =
					(EnterpriseDT.Util.Socks.Socks5Context) context;

				// Checking this clears the SOCKS 4 button in the same panel and fires
				// SocksRadioButton_CheckedChanged, which shows the SOCKS 5 tab.
				this.socks5RadioButton.Checked = true;
				// Both boxes start checked from the designer, so they are cleared first and only
				// methods present in AuthMethods check them again; clearing the password box also
				// disables the user name and password boxes.
				this.nullAuthCheckBox.Checked = false;
				this.passwordAuthCheckBox.Checked = false;

				foreach (EnterpriseDT.Util.Socks.Socks5AuthMethod method in
					s5.AuthMethods)
				{
					if (method is EnterpriseDT.Util.Socks.Socks5NoAuthMethod)
					{
						this.nullAuthCheckBox.Checked = true;
					}
					else if (method is EnterpriseDT.Util.Socks.Socks5UserNamePasswordAuthMethod)
					{
						EnterpriseDT.Util.Socks.Socks5UserNamePasswordAuthMethod userPass =
							(EnterpriseDT.Util.Socks.Socks5UserNamePasswordAuthMethod) method;
						// Checking this fires PasswordAuthCheckBox_CheckedChanged, which enables
						// the user name and password boxes filled just below.
						this.passwordAuthCheckBox.Checked 				= true;
						this.socks5UserNameTextBox.Text					= userPass.UserName;
						this.socks5PasswordTextBox.Text				= userPass.Password;
					}
				}
			}
		}

		protected override void Dispose( bool disposing )
		{
			if ( disposing && this.components != null )
			{
				this.components.Dispose();
			}
			base.Dispose( disposing );
		}

		private void InitializeComponent()
		{
			ResourceManager resources = new ResourceManager(typeof(ProxySettingsForm));
			this.tabControl = new System.Windows.Forms.TabControl();
			this.socks4Tab = new System.Windows.Forms.TabPage();
			this.proxyResolutionCheckBox = new System.Windows.Forms.CheckBox();
			this.socks4UserNameTextBox = new System.Windows.Forms.TextBox();
			this.socks4UserNameLabel = new System.Windows.Forms.Label();
			this.socks5Tab = new System.Windows.Forms.TabPage();
			this.socks5PasswordTextBox = new System.Windows.Forms.TextBox();
			this.socks5PasswordLabel = new System.Windows.Forms.Label();
			this.socks5UserNameTextBox = new System.Windows.Forms.TextBox();
			this.socks5UserNameLabel = new System.Windows.Forms.Label();
			this.passwordAuthCheckBox = new System.Windows.Forms.CheckBox();
			this.nullAuthCheckBox = new System.Windows.Forms.CheckBox();
			this.okButton = new System.Windows.Forms.Button();
			this.cancelButton = new System.Windows.Forms.Button();
			this.choicePanel = new System.Windows.Forms.Panel();
			this.internetAddressTextBox = new System.Windows.Forms.TextBox();
			this.internetAddressLabel = new System.Windows.Forms.Label();
			this.portTextBox = new System.Windows.Forms.TextBox();
			this.portLabel = new System.Windows.Forms.Label();
			this.addressTextBox = new System.Windows.Forms.TextBox();
			this.addressLabel = new System.Windows.Forms.Label();
			this.socks4RadioButton = new System.Windows.Forms.RadioButton();
			this.socks5RadioButton = new System.Windows.Forms.RadioButton();
			this.typeLabel = new System.Windows.Forms.Label();
			this.tabControl.SuspendLayout();
			this.socks4Tab.SuspendLayout();
			this.socks5Tab.SuspendLayout();
			this.choicePanel.SuspendLayout();
			this.SuspendLayout();
			// 
			// tabControl
			// 
			this.tabControl.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.tabControl.Appearance = System.Windows.Forms.TabAppearance.FlatButtons;
			this.tabControl.Controls.Add(this.socks4Tab);
			this.tabControl.Controls.Add(this.socks5Tab);
			this.tabControl.Location = new System.Drawing.Point(16, 128);
			this.tabControl.Name = "tabControl";
			this.tabControl.SelectedIndex = 0;
			this.tabControl.Size = new System.Drawing.Size(290, 144);
			this.tabControl.TabIndex = 2;
			//
			// socks4Tab
			// 
			this.socks4Tab.Controls.Add(this.proxyResolutionCheckBox);
			this.socks4Tab.Controls.Add(this.socks4UserNameTextBox);
			this.socks4Tab.Controls.Add(this.socks4UserNameLabel);
			this.socks4Tab.Location = new System.Drawing.Point(4, 25);
			this.socks4Tab.Name = "socks4Tab";
			this.socks4Tab.Size = new System.Drawing.Size(282, 115);
			this.socks4Tab.TabIndex = 0;
			this.socks4Tab.Text = "SOCKS 4/4A";
			// 
			// proxyResolutionCheckBox
			// 
			this.proxyResolutionCheckBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			this.proxyResolutionCheckBox.Checked = true;
			this.proxyResolutionCheckBox.CheckState = System.Windows.Forms.CheckState.Checked;
			this.proxyResolutionCheckBox.Location = new System.Drawing.Point(4, 68);
			this.proxyResolutionCheckBox.Name = "proxyResolutionCheckBox";
			this.proxyResolutionCheckBox.Size = new System.Drawing.Size(273, 32);
			this.proxyResolutionCheckBox.TabIndex = 3;
			this.proxyResolutionCheckBox.Text = "&Resolve server name on proxy (SOCKS4A only)";
			// 
			// socks4UserNameTextBox
			//
			this.socks4UserNameTextBox.Location = new System.Drawing.Point(4, 32);
			this.socks4UserNameTextBox.Name = "socks4UserNameTextBox";
			this.socks4UserNameTextBox.TabIndex = 2;
			this.socks4UserNameTextBox.Text = "";
			// 
			// socks4UserNameLabel
			//
			this.socks4UserNameLabel.Location = new System.Drawing.Point(4, 16);
			this.socks4UserNameLabel.Name = "socks4UserNameLabel";
			this.socks4UserNameLabel.Size = new System.Drawing.Size(104, 23);
			this.socks4UserNameLabel.TabIndex = 1;
			this.socks4UserNameLabel.Text = "&User Name";
			//
			// socks5Tab
			// 
			this.socks5Tab.Controls.Add(this.socks5PasswordTextBox);
			this.socks5Tab.Controls.Add(this.socks5PasswordLabel);
			this.socks5Tab.Controls.Add(this.socks5UserNameTextBox);
			this.socks5Tab.Controls.Add(this.socks5UserNameLabel);
			this.socks5Tab.Controls.Add(this.passwordAuthCheckBox);
			this.socks5Tab.Controls.Add(this.nullAuthCheckBox);
			this.socks5Tab.Location = new System.Drawing.Point(4, 25);
			this.socks5Tab.Name = "socks5Tab";
			this.socks5Tab.Size = new System.Drawing.Size(282, 115);
			this.socks5Tab.TabIndex = 1;
			this.socks5Tab.Text = "SOCKS 5";
			// 
			// socks5PasswordTextBox
			// 
			this.socks5PasswordTextBox.Location = new System.Drawing.Point(124, 86);
			this.socks5PasswordTextBox.Name = "socks5PasswordTextBox";
			this.socks5PasswordTextBox.PasswordChar = '*';
			this.socks5PasswordTextBox.Size = new System.Drawing.Size(82, 20);
			this.socks5PasswordTextBox.TabIndex = 9;
			this.socks5PasswordTextBox.Text = "";
			// 
			// socks5PasswordLabel
			// 
			this.socks5PasswordLabel.Location = new System.Drawing.Point(123, 72);
			this.socks5PasswordLabel.Name = "socks5PasswordLabel";
			this.socks5PasswordLabel.Size = new System.Drawing.Size(104, 23);
			this.socks5PasswordLabel.TabIndex = 7;
			this.socks5PasswordLabel.Text = "P&assword";
			// 
			// socks5UserNameTextBox
			// 
			this.socks5UserNameTextBox.Location = new System.Drawing.Point(32, 86);
			this.socks5UserNameTextBox.Name = "socks5UserNameTextBox";
			this.socks5UserNameTextBox.Size = new System.Drawing.Size(82, 20);
			this.socks5UserNameTextBox.TabIndex = 8;
			this.socks5UserNameTextBox.Text = "";
			// 
			// socks5UserNameLabel
			// 
			this.socks5UserNameLabel.Location = new System.Drawing.Point(32, 72);
			this.socks5UserNameLabel.Name = "socks5UserNameLabel";
			this.socks5UserNameLabel.Size = new System.Drawing.Size(85, 23);
			this.socks5UserNameLabel.TabIndex = 6;
			this.socks5UserNameLabel.Text = "User &Name";
			// 
			// passwordAuthCheckBox
			// 
			this.passwordAuthCheckBox.Checked = true;
			this.passwordAuthCheckBox.CheckState = System.Windows.Forms.CheckState.Checked;
			this.passwordAuthCheckBox.Location = new System.Drawing.Point(4, 46);
			this.passwordAuthCheckBox.Name = "passwordAuthCheckBox";
			this.passwordAuthCheckBox.Size = new System.Drawing.Size(192, 24);
			this.passwordAuthCheckBox.TabIndex = 5;
			this.passwordAuthCheckBox.Text = "Allow &Password authentication";
			this.passwordAuthCheckBox.CheckedChanged += new
				System.EventHandler(this.PasswordAuthCheckBox_CheckedChanged);
			// 
			// nullAuthCheckBox
			// 
			this.nullAuthCheckBox.Checked = true;
			this.nullAuthCheckBox.CheckState = System.Windows.Forms.CheckState.Checked;
			this.nullAuthCheckBox.Location = new System.Drawing.Point(4, 13);
			this.nullAuthCheckBox.Name = "nullAuthCheckBox";
			this.nullAuthCheckBox.Size = new System.Drawing.Size(168, 24);
			this.nullAuthCheckBox.TabIndex = 4;
			this.nullAuthCheckBox.Text = "Allow &Null authentication";
			//
			// okButton
			//
			this.okButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			this.okButton.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.okButton.Location = new System.Drawing.Point(146, 274);
			this.okButton.Name = "okButton";
			this.okButton.TabIndex = 3;
			this.okButton.Text = "OK";
			//
			// cancelButton
			//
			this.cancelButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			this.cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cancelButton.Location = new System.Drawing.Point(226, 274);
			this.cancelButton.Name = "cancelButton";
			this.cancelButton.TabIndex = 4;
			this.cancelButton.Text = "Cancel";
			//
			// choicePanel
			// 
			this.choicePanel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			this.choicePanel.Controls.Add(this.internetAddressTextBox);
			this.choicePanel.Controls.Add(this.internetAddressLabel);
			this.choicePanel.Controls.Add(this.portTextBox);
			this.choicePanel.Controls.Add(this.portLabel);
			this.choicePanel.Controls.Add(this.addressTextBox);
			this.choicePanel.Controls.Add(this.addressLabel);
			this.choicePanel.Controls.Add(this.socks4RadioButton);
			this.choicePanel.Controls.Add(this.socks5RadioButton);
			this.choicePanel.Controls.Add(this.typeLabel);
			this.choicePanel.Location = new System.Drawing.Point(16, 16);
			this.choicePanel.Name = "choicePanel";
			this.choicePanel.Size = new System.Drawing.Size(290, 144);
			this.choicePanel.TabIndex = 1;
			// 
			// internetAddressTextBox
			//
			this.internetAddressTextBox.Location = new System.Drawing.Point(8, 120);
			this.internetAddressTextBox.Name = "internetAddressTextBox";
			this.internetAddressTextBox.Size = new System.Drawing.Size(176, 20);
			this.internetAddressTextBox.TabIndex = 9;
			this.internetAddressTextBox.Text = "";
			//
			// internetAddressLabel
			//
			this.internetAddressLabel.Location = new System.Drawing.Point(8, 104);
			this.internetAddressLabel.Name = "internetAddressLabel";
			this.internetAddressLabel.Size = new System.Drawing.Size(192, 40);
			this.internetAddressLabel.TabIndex = 8;
			this.internetAddressLabel.Text = "Proxy Address on &Internet (optional)";
			//
			// portTextBox
			//
			this.portTextBox.Location = new System.Drawing.Point(200, 72);
			this.portTextBox.Name = "portTextBox";
			this.portTextBox.Size = new System.Drawing.Size(72, 20);
			this.portTextBox.TabIndex = 7;
			this.portTextBox.Text = "1080";
			//
			// portLabel
			//
			this.portLabel.Location = new System.Drawing.Point(200, 56);
			this.portLabel.Name = "portLabel";
			this.portLabel.Size = new System.Drawing.Size(80, 23);
			this.portLabel.TabIndex = 5;
			this.portLabel.Text = "Proxy &Port";
			//
			// addressTextBox
			//
			this.addressTextBox.Location = new System.Drawing.Point(8, 72);
			this.addressTextBox.Name = "addressTextBox";
			this.addressTextBox.Size = new System.Drawing.Size(176, 20);
			this.addressTextBox.TabIndex = 6;
			this.addressTextBox.Text = "";
			//
			// addressLabel
			//
			this.addressLabel.Location = new System.Drawing.Point(8, 56);
			this.addressLabel.Name = "addressLabel";
			this.addressLabel.Size = new System.Drawing.Size(128, 23);
			this.addressLabel.TabIndex = 4;
			this.addressLabel.Text = "Proxy Address on &LAN";
			// 
			// socks4RadioButton
			// 
			this.socks4RadioButton.Checked = true;
			this.socks4RadioButton.Location = new System.Drawing.Point(16, 24);
			this.socks4RadioButton.Name = "socks4RadioButton";
			this.socks4RadioButton.Size = new System.Drawing.Size(96, 24);
			this.socks4RadioButton.TabIndex = 2;
			this.socks4RadioButton.TabStop = true;
			this.socks4RadioButton.Text = "SOCKS &4/4A";
			this.socks4RadioButton.CheckedChanged += new
				System.EventHandler(this.SocksRadioButton_CheckedChanged);
			//
			// socks5RadioButton
			//
			this.socks5RadioButton.Location = new System.Drawing.Point(120, 24);
			this.socks5RadioButton.Name = "socks5RadioButton";
			this.socks5RadioButton.TabIndex = 3;
			this.socks5RadioButton.Text = "SOCKS &5";
			this.socks5RadioButton.CheckedChanged += new
				System.EventHandler(SocksRadioButton_CheckedChanged);
			//
			// typeLabel
			//
			this.typeLabel.Location = new System.Drawing.Point(8, 8);
			this.typeLabel.Name = "typeLabel";
			this.typeLabel.Size = new System.Drawing.Size(120, 23);
			this.typeLabel.TabIndex = 1;
			this.typeLabel.Text = "Type of SOCKS Proxy:";
			//
			// ProxySettingsForm
			//
			this.AcceptButton = this.okButton;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.CancelButton = this.cancelButton;
			this.ClientSize = new System.Drawing.Size(322, 312);
			this.Controls.Add(this.cancelButton);
			this.Controls.Add(this.okButton);
			this.Controls.Add(this.tabControl);
			this.Controls.Add(this.choicePanel);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Name = "ProxySettingsForm";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Obsolete. Use ProxySettings";
			this.Closing += new
				System.ComponentModel.CancelEventHandler(ProxySettingsForm_Closing);
			this.Load += new
				System.EventHandler(this.ProxySettingsForm_Load);
			this.tabControl.ResumeLayout(false);
			this.socks4Tab.ResumeLayout(false);
			this.socks5Tab.ResumeLayout(false);
			this.choicePanel.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		private void ProxySettingsForm_Load(object sender, System.EventArgs e)
		{
			// The panel (y 16 to 160) overlaps the tab control (from y 128), so bringing the panel
			// to front keeps its lowest row, the internet address box, drawn above the tab strip.
			choicePanel.BringToFront();
		}

		private void SocksRadioButton_CheckedChanged(object sender, System.EventArgs e)
		{
			// Both radio buttons share this handler and it fires for the one being unchecked as
			// well as the one being checked; both calls select the same tab.
			if (socks4RadioButton.Checked)
			{
				tabControl.SelectedTab = socks4Tab;
			}
			else
			{
				tabControl.SelectedTab = socks5Tab;
			}
		}

		private void PasswordAuthCheckBox_CheckedChanged(object sender, System.EventArgs e)
		{
			// Credentials are editable only while password authentication is allowed.
			socks5UserNameTextBox.Enabled = socks5PasswordTextBox.Enabled = passwordAuthCheckBox.Checked;
		}

		private void ProxySettingsForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// Checks run only for OK; any other close skips them and leaves ProxySettings as it
			// was.
			if (this.DialogResult == System.Windows.Forms.DialogResult.OK)
			{
				EnterpriseDT.Util.Socks.SocksContext psc;
				// Exactly one of the two radio buttons is checked, so not SOCKS 4 means SOCKS 5.
				if (!socks4RadioButton.Checked)
				{
					psc = new EnterpriseDT.Util.Socks.Socks5Context();
				}
				else
				{
					psc = new EnterpriseDT.Util.Socks.Socks4Context();
				}

				try
				{
					psc.ProxyAddress = DnsResolvers.DnsResolver.ResolveAddress(addressTextBox.Text);
				}
				catch (Exception)
				{
					MessageBox.Show("Could not resolve address, " +
						addressTextBox.Text);
				}

				// A null address cancels the close, keeping the dialog open with the entered
				// values.
				if (psc.ProxyAddress == null)
				{
					MessageBox.Show(this,
						"Could not parse LAN address, " +
						addressTextBox.Text);
					e.Cancel = true;
					return;
				}

				try
				{
					// int.Parse throws on empty or non-numeric text such as "10a" and on values
					// outside Int32 range, which cancels the close.
					psc.ProxyPort = int.Parse(portTextBox.Text);
				}
				catch (Exception pe)
				{
					MessageBox.Show(this,
						"Could not parse port number.",
						pe.Message);
					e.Cancel = true;
					return;
				}

				// The internet address is passed as the raw text, so an empty box gives an empty
				// string.
				psc.PublicProxyAddress = internetAddressTextBox.Text;

				if (psc is EnterpriseDT.Util.Socks.Socks4Context)
				{
					EnterpriseDT.Util.Socks.Socks4Context s4psc =
						(EnterpriseDT.Util.Socks.Socks4Context) psc;

					s4psc.UserName					= socks4UserNameTextBox.Text;
					s4psc.UseClientNameResolution	= ! proxyResolutionCheckBox.Checked;
				}
				else
				{
					EnterpriseDT.Util.Socks.Socks5Context s5psc =
						(EnterpriseDT.Util.Socks.Socks5Context) psc;

					// No-auth is added before user name/password, so when both are allowed the
					// list holds them in that order.
					if (nullAuthCheckBox.Checked)
						s5psc.AuthMethods.Add(new EnterpriseDT.Util.Socks.Socks5NoAuthMethod());
					if (passwordAuthCheckBox.Checked)
						s5psc.AuthMethods.Add(
							new EnterpriseDT.Util.Socks.Socks5UserNamePasswordAuthMethod(socks5UserNameTextBox.Text, socks5PasswordTextBox.Text));

					// With both boxes unchecked the list is empty and the close is cancelled.
					if (s5psc.AuthMethods.Count == 0)
					{
						MessageBox.Show(this,
							"Please select at least one authentication method.");
						e.Cancel = true;
						return;
					}
				}

				// Assigned only after every check has passed, so a cancelled close never stores a
				// half-built context.
				proxySettings = psc;
			}
		}

		public EnterpriseDT.Util.Socks.SocksContext ProxySettings
		{
			get { return proxySettings; }
		}
	}
}
