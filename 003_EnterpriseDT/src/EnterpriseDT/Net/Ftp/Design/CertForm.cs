/*
 * A Windows Forms dialog for browsing, importing and removing certificates in a chosen store
 * location and store name. The constructor fills both combo boxes with ComboItem entries that wrap
 * store enum values, and fills two description tables keyed by the same values. Changing either
 * selection shows the matching description and rebuilds the list. Each row comes from
 * SSLFTPCertificate.GetCertificates and keeps its certificate in Tag, where the remove handler
 * reads it back. Store errors are caught and shown in message boxes instead of propagating.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;
using EnterpriseDT.Net.Ftp.Ssl;
using PasswordDialog = PasswordDialogs.PasswordForm;

namespace EnterpriseDT.Net.Ftp.Design {
	[Obsolete("This component is no longer supported.")]
	public class CertForm : System.Windows.Forms.Form {
		private System.Windows.Forms.ListView certListView;
		private System.Windows.Forms.Button importButton;
		private System.Windows.Forms.OpenFileDialog openFileDialog;
		private System.Windows.Forms.Button removeButton;
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.ColumnHeader certSubjectCol;
		private System.Windows.Forms.ColumnHeader certIssuerCol;
		private System.Windows.Forms.ColumnHeader certExpiryCol;
		private System.Windows.Forms.ImageList certImageList;
		private System.Windows.Forms.ComboBox locationComboBox;
		private System.Windows.Forms.ComboBox nameComboBox;
		private System.Windows.Forms.Label locationDescLabel;
		private System.Windows.Forms.Label nameDescLabel;
		private System.Windows.Forms.Label certificatesLabel;
		private System.Windows.Forms.Label locationLabel;
		private System.Windows.Forms.Label nameLabel;
		private System.Windows.Forms.Button closeButton;

		/// <summary>
		/// Maps each SSLFTPStoreLocation value to the description shown under the location combo.
		/// Keys must match the values wrapped by the combo items, or the lookup returns null.
		/// </summary>
		Hashtable descLocations = new Hashtable();
		Hashtable descNames = new Hashtable();


		public CertForm() {
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			// Clears the designer placeholder text so the labels stay empty until a selection
			// event sets a description.
			locationDescLabel.Text = "";
			nameDescLabel.Text = "";

			locationComboBox.Items.Add(new ComboItem("Local Machine", SSLFTPStoreLocation.LocalMachine));
			descLocations[SSLFTPStoreLocation.LocalMachine] = "The certificate store for the local computer.";		

			locationComboBox.Items.Add(new ComboItem("Local Machine Enterprise", SSLFTPStoreLocation.LocalMachineEnterprise));
			descLocations[SSLFTPStoreLocation.LocalMachineEnterprise] = "The certificate store for the local machine enterprise downloaded from a network setting.";		

			locationComboBox.Items.Add(new ComboItem("Local Machine Group Policy", SSLFTPStoreLocation.LocalMachineGroupPolicy));
			descLocations[SSLFTPStoreLocation.LocalMachineGroupPolicy] = "The certificate store for the local machine group policy downloaded from a network setting.";		

			locationComboBox.Items.Add(new ComboItem("Services", SSLFTPStoreLocation.Services));
			descLocations[SSLFTPStoreLocation.Services] = "The certificate store for a specified service account.";		

			locationComboBox.Items.Add(new ComboItem("Users", SSLFTPStoreLocation.Users));
			descLocations[SSLFTPStoreLocation.Users] = "The certificate store for the users group of this computer.";		

			locationComboBox.Items.Add(new ComboItem("Current User", SSLFTPStoreLocation.CurrentUser));
			descLocations[SSLFTPStoreLocation.CurrentUser] = "The certificate store for the currently logged-on user.";		

			locationComboBox.Items.Add(new ComboItem("Current User Group Policy", SSLFTPStoreLocation.CurrentUserGroupPolicy));
			descLocations[SSLFTPStoreLocation.CurrentUserGroupPolicy] = "The certificate store for the currently logged-on group.";		

			// Setting the index raises SelectedIndexChanged, which fills the location description
			// and calls ListCertificates. The name combo has no selection yet, so that call only
			// clears the list.
			locationComboBox.SelectedIndex = 0;

			nameComboBox.Items.Add(new ComboItem("Trusted root certification authorities", SSLFTPStoreName.TrustedRootCAs));
			descNames[SSLFTPStoreName.TrustedRootCAs] = "Specifies certificates in the Trusted Root Certification Authorities store.";		

			nameComboBox.Items.Add(new ComboItem("Intermediate certification authorities", SSLFTPStoreName.IntermediateCAs));
			descNames[SSLFTPStoreName.IntermediateCAs] = "Specifies certificates in the Intermediate Certification Authorities store.";		

			nameComboBox.Items.Add(new ComboItem("Current User", SSLFTPStoreName.CurrentUser));
			descNames[SSLFTPStoreName.CurrentUser] = "Specifies certificates issued to the current user.";		

			nameComboBox.Items.Add(new ComboItem("Software publisher certificates (SPC)", SSLFTPStoreName.SoftwarePublishers));
			descNames[SSLFTPStoreName.SoftwarePublishers] = "Specifies software publisher certificates.";		

			// Both combos now have a selection, so this event performs the first real listing;
			// CertForm_Load lists again when the form loads.
			nameComboBox.SelectedIndex = 0;
		}

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing ) {
			if( disposing ) {
				if (components != null) {
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent() {
			this.components = new System.ComponentModel.Container();
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(CertForm));
			this.certListView = new System.Windows.Forms.ListView();
			this.certSubjectCol = new System.Windows.Forms.ColumnHeader();
			this.certIssuerCol = new System.Windows.Forms.ColumnHeader();
			this.certExpiryCol = new System.Windows.Forms.ColumnHeader();
			this.certImageList = new System.Windows.Forms.ImageList(this.components);
			this.importButton = new System.Windows.Forms.Button();
			this.openFileDialog = new System.Windows.Forms.OpenFileDialog();
			this.removeButton = new System.Windows.Forms.Button();
			this.locationComboBox = new System.Windows.Forms.ComboBox();
			this.locationLabel = new System.Windows.Forms.Label();
			this.nameComboBox = new System.Windows.Forms.ComboBox();
			this.nameLabel = new System.Windows.Forms.Label();
			this.certificatesLabel = new System.Windows.Forms.Label();
			this.locationDescLabel = new System.Windows.Forms.Label();
			this.nameDescLabel = new System.Windows.Forms.Label();
			this.closeButton = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// certListView
			// 
			this.certListView.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.certListView.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																						   this.certSubjectCol,
																						   this.certIssuerCol,
																						   this.certExpiryCol});
			this.certListView.FullRowSelect = true;
			this.certListView.GridLines = true;
			this.certListView.Location = new System.Drawing.Point(16, 104);
			this.certListView.Name = "certListView";
			this.certListView.Size = new System.Drawing.Size(528, 224);
			this.certListView.SmallImageList = this.certImageList;
			this.certListView.Sorting = System.Windows.Forms.SortOrder.Ascending;
			this.certListView.TabIndex = 0;
			this.certListView.View = System.Windows.Forms.View.Details;
			// 
			// certSubjectCol
			// 
			this.certSubjectCol.Text = "Issued To";
			this.certSubjectCol.Width = 196;
			// 
			// certIssuerCol
			// 
			this.certIssuerCol.Text = "Issued By";
			this.certIssuerCol.Width = 196;
			// 
			// certExpiryCol
			// 
			this.certExpiryCol.Text = "Expiration Date";
			this.certExpiryCol.Width = 115;
			// 
			// certImageList
			// 
			this.certImageList.ImageSize = new System.Drawing.Size(16, 16);
			this.certImageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("certImageList.ImageStream")));
			this.certImageList.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// importButton
			// 
			this.importButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.importButton.Location = new System.Drawing.Point(16, 336);
			this.importButton.Name = "importButton";
			this.importButton.TabIndex = 1;
			this.importButton.Text = "Import...";
			this.importButton.Click += new System.EventHandler(this.importButton_Click);
			// 
			// openFileDialog
			// 
			this.openFileDialog.Filter = "Certificate Files (*.pem,*.cer,*.pfx)|*.pem;*.cer;*.pfx|All Files (*.*)|*.*";
			this.openFileDialog.ShowReadOnly = true;
			// 
			// removeButton
			// 
			this.removeButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.removeButton.Location = new System.Drawing.Point(104, 336);
			this.removeButton.Name = "removeButton";
			this.removeButton.TabIndex = 2;
			this.removeButton.Text = "Remove";
			this.removeButton.Click += new System.EventHandler(this.removeButton_Click);
			// 
			// locationComboBox
			// 
			this.locationComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.locationComboBox.Location = new System.Drawing.Point(16, 32);
			this.locationComboBox.Name = "locationComboBox";
			this.locationComboBox.Size = new System.Drawing.Size(256, 21);
			this.locationComboBox.TabIndex = 3;
			this.locationComboBox.SelectedIndexChanged += new System.EventHandler(this.locationComboBox_SelectedIndexChanged);
			// 
			// locationLabel
			// 
			this.locationLabel.Location = new System.Drawing.Point(16, 19);
			this.locationLabel.Name = "locationLabel";
			this.locationLabel.TabIndex = 5;
			this.locationLabel.Text = "Location";
			// 
			// nameComboBox
			// 
			this.nameComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.nameComboBox.Location = new System.Drawing.Point(288, 32);
			this.nameComboBox.Name = "nameComboBox";
			this.nameComboBox.Size = new System.Drawing.Size(256, 21);
			this.nameComboBox.TabIndex = 6;
			this.nameComboBox.SelectedIndexChanged += new System.EventHandler(this.nameComboBox_SelectedIndexChanged);
			// 
			// nameLabel
			// 
			this.nameLabel.Location = new System.Drawing.Point(288, 19);
			this.nameLabel.Name = "nameLabel";
			this.nameLabel.TabIndex = 8;
			this.nameLabel.Text = "Store Name";
			// 
			// certificatesLabel
			// 
			this.certificatesLabel.Location = new System.Drawing.Point(16, 91);
			this.certificatesLabel.Name = "certificatesLabel";
			this.certificatesLabel.TabIndex = 9;
			this.certificatesLabel.Text = "Certificates";
			// 
			// locationDescLabel
			// 
			this.locationDescLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.locationDescLabel.Location = new System.Drawing.Point(24, 56);
			this.locationDescLabel.Name = "locationDescLabel";
			this.locationDescLabel.Size = new System.Drawing.Size(248, 32);
			this.locationDescLabel.TabIndex = 10;
			this.locationDescLabel.Text = "locationDescLabel";
			// 
			// nameDescLabel
			// 
			this.nameDescLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.nameDescLabel.Location = new System.Drawing.Point(296, 56);
			this.nameDescLabel.Name = "nameDescLabel";
			this.nameDescLabel.Size = new System.Drawing.Size(248, 32);
			this.nameDescLabel.TabIndex = 11;
			this.nameDescLabel.Text = "nameDescLabel";
			// 
			// closeButton
			// 
			this.closeButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.closeButton.Location = new System.Drawing.Point(464, 336);
			this.closeButton.Name = "closeButton";
			this.closeButton.TabIndex = 12;
			this.closeButton.Text = "Close";
			this.closeButton.Click += new System.EventHandler(this.closeButton_Click);
			// 
			// CertForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(560, 374);
			this.Controls.Add(this.closeButton);
			this.Controls.Add(this.nameDescLabel);
			this.Controls.Add(this.locationDescLabel);
			this.Controls.Add(this.nameComboBox);
			this.Controls.Add(this.nameLabel);
			this.Controls.Add(this.locationComboBox);
			this.Controls.Add(this.removeButton);
			this.Controls.Add(this.importButton);
			this.Controls.Add(this.certListView);
			this.Controls.Add(this.locationLabel);
			this.Controls.Add(this.certificatesLabel);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MinimizeBox = false;
			this.MinimumSize = new System.Drawing.Size(568, 408);
			this.Name = "CertForm";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Certificate Management";
			this.Load += new System.EventHandler(this.CertForm_Load);
			this.ResumeLayout(false);

		}
		#endregion

		private void CertForm_Load(object sender, System.EventArgs e)
		{
			ListCertificates();
		}

		private void ListCertificates() {
			ListCertificates(null);
		}

		/// <summary>
		/// Rebuilds the list for the current location and name, selecting rows that match the
		/// selected certificate. It skips the store query when either combo is empty, because
		/// StoreLocation and StoreName would fail on a null selection.
		/// </summary>
		private void ListCertificates(SSLFTPCertificate selected) {
			try {
				certListView.Items.Clear();
				if (locationComboBox.SelectedItem != null && nameComboBox.SelectedItem != null) {
					SSLFTPCertificate[] certs = SSLFTPCertificate.GetCertificates(StoreLocation, StoreName);
					foreach (SSLFTPCertificate cert in certs) {
						ListViewItem item = new ListViewItem(cert.Name);
						item.SubItems.Add(cert.IssuerName);
						item.SubItems.Add(cert.ExpirationDate.ToShortDateString());
						item.Tag = cert;
						// Every row uses image 0, the first image in certImageList loaded from
						// resources.
						item.ImageIndex = 0;
						certListView.Items.Add(item);
						// Rows are matched by Name rather than by reference, so every certificate
						// sharing the selected subject name is highlighted.
						if (selected != null && selected.Name == cert.Name) {
							item.Selected = true;
						}
					}
				}
			}
			catch (Exception e) {
				MessageBox.Show(this,
								"Error opening certificate store: " + e.Message,
								"Error Opening Certificate Store",
								MessageBoxButtons.OK,
								MessageBoxIcon.Error);
			}
		}

		private void importButton_Click(object sender, System.EventArgs e) {
			try {
				if (openFileDialog.ShowDialog(this) == DialogResult.OK) {
					SSLFTPCertificate cert = null;
					// The extension is upper-cased, so ".pem" and ".PEM" take the same branch. Any
					// other extension, or none, falls through to CreateFromFile.
					switch (System.IO.Path.GetExtension(openFileDialog.FileName).ToUpper()) {
						case ".PEM":
							cert = SSLFTPCertificate.CreateFromPEM(openFileDialog.FileName);
							break;
						case ".CER":
							cert = SSLFTPCertificate.CreateFromCER(openFileDialog.FileName);
							break;
						case ".PFX":
							PasswordDialog dlg = new PasswordDialog();
							dlg.Text = "Please enter the password of the PFX File";
							// If the password dialog is cancelled, cert stays null and nothing is
							// imported, with no message shown.
							if (dlg.ShowDialog(this)==DialogResult.OK) {
								cert = SSLFTPCertificate.CreateFromPFX(openFileDialog.FileName, dlg.Password, true);
							}
							break;
						default:
							cert = SSLFTPCertificate.CreateFromFile(openFileDialog.FileName);
							break;
					}
					// After import, the list is rebuilt with the new certificate passed in so its
					// row comes up selected.
					if (cert != null) {
						SSLFTPCertificate.ImportIntoStore(cert, StoreLocation, StoreName);
						ListCertificates(cert);
					}
				}
			}
			catch (Exception ex) {
				MessageBox.Show(this,
								"Error importing certificate: " + ex.Message,
								"Error Importing Certificate",
								MessageBoxButtons.OK,
								MessageBoxIcon.Error);
			}
		}

		private void removeButton_Click(object sender, System.EventArgs e) {
			try {
				if (certListView.SelectedItems.Count > 0) {
					// Certificates are removed from the store inside the loop, but the list is
					// rebuilt only after the loop, so SelectedItems is not changed while it is
					// being enumerated.
					foreach (ListViewItem item in certListView.SelectedItems) {
						bool cont = true;
						SSLFTPCertificate cert = (SSLFTPCertificate)item.Tag;
						// Yes removes this certificate and No skips it. Cancel stops the remaining
						// items, while removals already done stay in effect.
						switch (MessageBox.Show(this, 
												"Are you sure you would like to remove the certificate, \"" + cert.Name + "\"?", 
												"Removing Certificate",
												MessageBoxButtons.YesNoCancel,
												MessageBoxIcon.Question)) {
							case DialogResult.Yes:
								SSLFTPCertificate.RemoveFromStore(cert, StoreLocation, StoreName);
								break;
							case DialogResult.No:
								break;
							case DialogResult.Cancel:
								cont = false;
								break;
						}
						if (!cont) {
							break;
						}
					}
					// Refreshes after the loop, including when it was stopped by Cancel, so
					// removed certificates disappear from the list.
					ListCertificates();
				}
			}
			catch (Exception ex) {
				MessageBox.Show(this,
								"Error opening certificate store: " + ex.Message,
								"Error Opening Certificate Store",
								MessageBoxButtons.OK,
								MessageBoxIcon.Error);
			}
		}

		private void locationComboBox_SelectedIndexChanged(object sender, System.EventArgs e) {
			if (locationComboBox.SelectedItem != null) {
				ComboItem w = (ComboItem)locationComboBox.SelectedItem;
				// Looks up the description by the wrapped enum value, the same key used when the
				// table was filled in the constructor.
				locationDescLabel.Text = (string)descLocations[w.Wrapped];
				ListCertificates();
			}
		}

		/// <summary>
		/// Mirrors the location handler: updates the store-name description and reloads the list
		/// for the new combination.
		/// </summary>
		private void nameComboBox_SelectedIndexChanged(object sender, System.EventArgs e) {
			if (nameComboBox.SelectedItem != null) {
				ComboItem w = (ComboItem)nameComboBox.SelectedItem;
				nameDescLabel.Text = (string)descNames[w.Wrapped];
				ListCertificates();
			}
		}

		private void closeButton_Click(object sender, System.EventArgs e) {
			Close();
		}

		/// <summary>
		/// Unwraps the selected location item to its enum value and throws if nothing is selected.
		/// Both combos are drop-down lists given index 0 in the constructor, so after construction
		/// a selection is present.
		/// </summary>
		private SSLFTPStoreLocation StoreLocation {
			get {
				return (SSLFTPStoreLocation)((ComboItem)locationComboBox.SelectedItem).Wrapped;
			}
		}

		/// <summary>
		/// Same unwrapping as StoreLocation, but for the store-name combo; the import and remove
		/// handlers pass both values to the store calls.
		/// </summary>
		private SSLFTPStoreName StoreName {
			get {
				return (SSLFTPStoreName)((ComboItem)nameComboBox.SelectedItem).Wrapped;
			}
		}
	}
}
