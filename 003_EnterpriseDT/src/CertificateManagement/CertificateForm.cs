/*
 * A Windows Forms dialog for browsing one certificate store, chosen by location and store name,
 * and for importing certificates into it or removing them. The constructor fills both combo boxes
 * with ComboItem entries that wrap store enum values, and keeps two hashtables that map each value
 * to a description shown under its box. Changing either selection, loading the form, importing and
 * removing all end in LoadCertificates, which is the only code that rebuilds the list view from
 * ProFTPCertificate.GetCertificates. Exceptions from store or file operations are caught in each
 * handler and shown in a message box rather than propagated.
 */
using EnterpriseDT.Net.Ftp.Pro;
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Resources;
using System.Windows.Forms;
using jTwEcta82s83x9oocvb;
using xi4ERIW19yYZdQ0h19G;

namespace CertificateManagement
{
    internal class CertificateForm : Form
    {
        /// <summary>
        /// The description tables are created before any SelectedIndex assignment. Setting
        /// SelectedIndex raises the SelectedIndexChanged handlers wired in InitializeComponent, and
        /// those handlers index these tables.
        /// </summary>
        public CertificateForm()
        {
            this.locationDescriptions = new Hashtable();
            this.nameDescriptions = new Hashtable();
            this.InitializeComponent();
            this.locationComboBox.Items.Add(new ComboItem("Local Machine", ProFTPStoreLocation.LocalMachine));
            // Each description is stored before SelectedIndex is set, so the handler finds an
            // entry for the first item instead of writing null into the label.
            this.locationDescriptions[ProFTPStoreLocation.LocalMachine] = "The certificate store for the local computer.";
            this.locationComboBox.Items.Add(new ComboItem("Local Machine Enterprise", ProFTPStoreLocation.LocalMachineEnterprise));
            this.locationDescriptions[ProFTPStoreLocation.LocalMachineEnterprise] = "The certificate store for the local machine enterprise downloaded from a network setting.";
            this.locationComboBox.Items.Add(new ComboItem("Local Machine Group Policy", ProFTPStoreLocation.LocalMachineGroupPolicy));
            this.locationDescriptions[ProFTPStoreLocation.LocalMachineGroupPolicy] = "The certificate store for the local machine group policy downloaded from a network setting.";
            this.locationComboBox.Items.Add(new ComboItem("Services", ProFTPStoreLocation.Services));
            this.locationDescriptions[ProFTPStoreLocation.Services] = "The certificate store for a specified service account.";
            this.locationComboBox.Items.Add(new ComboItem("Users", ProFTPStoreLocation.Users));
            this.locationDescriptions[ProFTPStoreLocation.Users] = "The certificate store for the users group of this computer.";
            this.locationComboBox.Items.Add(new ComboItem("Current User", ProFTPStoreLocation.CurrentUser));
            this.locationDescriptions[ProFTPStoreLocation.CurrentUser] = "The certificate store for the currently logged-on user.";
            this.locationComboBox.Items.Add(new ComboItem("Current User Group Policy", ProFTPStoreLocation.CurrentUserGroupPolicy));
            this.locationDescriptions[ProFTPStoreLocation.CurrentUserGroupPolicy] = "The certificate store for the currently logged-on group.";
            // At this point nameComboBox is still empty, so the refresh triggered here clears the
            // list and loads nothing because of the SelectedItem guard in LoadCertificates.
            this.locationComboBox.SelectedIndex = 0;
            this.nameComboBox.Items.Add(new ComboItem("Trusted root certification authorities", ProFTPStoreName.TrustedRootCAs));
            this.nameDescriptions[ProFTPStoreName.TrustedRootCAs] = "Specifies certificates in the Trusted Root Certification Authorities store.";
            this.nameComboBox.Items.Add(new ComboItem("Intermediate certification authorities", ProFTPStoreName.IntermediateCAs));
            this.nameDescriptions[ProFTPStoreName.IntermediateCAs] = "Specifies certificates in the Intermediate Certification Authorities store.";
            this.nameComboBox.Items.Add(new ComboItem("Current User", ProFTPStoreName.CurrentUser));
            this.nameDescriptions[ProFTPStoreName.CurrentUser] = "Specifies certificates issued to the current user.";
            this.nameComboBox.Items.Add(new ComboItem("Software publisher certificates (SPC)", ProFTPStoreName.SoftwarePublishers));
            this.nameDescriptions[ProFTPStoreName.SoftwarePublishers] = "Specifies software publisher certificates.";
            // This is the first point where both boxes have a selection, so the refresh triggered
            // here actually reads the store.
            this.nameComboBox.SelectedIndex = 0;
        }

        /// <summary>
        /// The components container owns certImageList (created with it in InitializeComponent), so
        /// disposing it releases the image list along with the form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && this.components != null)
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds and lays out every control and wires the event handlers that the constructor's
        /// selections depend on. The list view sorts ascending on its first column ("Issued To"),
        /// and its single-row icons come from the resource "certImageList.ImageStream".
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            ResourceManager resourceManager = new ResourceManager(typeof(CertificateForm));
            this.certListView = new ListView();
            this.issuedToColumn = new ColumnHeader();
            this.issuedByColumn = new ColumnHeader();
            this.expirationColumn = new ColumnHeader();
            this.certImageList = new ImageList(this.components);
            this.importButton = new Button();
            this.openFileDialog = new OpenFileDialog();
            this.removeButton = new Button();
            this.locationComboBox = new ComboBox();
            this.locationLabel = new Label();
            this.nameComboBox = new ComboBox();
            this.nameLabel = new Label();
            this.certificatesLabel = new Label();
            this.locationDescLabel = new Label();
            this.nameDescLabel = new Label();
            this.closeButton = new Button();
            base.SuspendLayout();
            this.certListView.Anchor = (((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right);
            this.certListView.Columns.AddRange(new ColumnHeader[]
            {
                this.issuedToColumn,
                this.issuedByColumn,
                this.expirationColumn
            });
            this.certListView.FullRowSelect = true;
            this.certListView.GridLines = true;
            this.certListView.Location = new Point(16, 104);
            this.certListView.Name = "certListView";
            this.certListView.Size = new Size(528, 224);
            this.certListView.SmallImageList = this.certImageList;
            this.certListView.Sorting = SortOrder.Ascending;
            this.certListView.TabIndex = 0;
            this.certListView.View = View.Details;
            this.issuedToColumn.Text = "Issued To";
            this.issuedToColumn.Width = 196;
            this.issuedByColumn.Text = "Issued By";
            this.issuedByColumn.Width = 196;
            this.expirationColumn.Text = "Expiration Date";
            this.expirationColumn.Width = 115;
            this.certImageList.ImageSize = new Size(16, 13);
            this.certImageList.ImageStream = (ImageListStreamer)resourceManager.GetObject("certImageList.ImageStream");
            this.certImageList.TransparentColor = Color.Transparent;
            this.importButton.Anchor = (AnchorStyles.Bottom | AnchorStyles.Left);
            this.importButton.Location = new Point(16, 336);
            this.importButton.Name = "importButton";
            this.importButton.TabIndex = 1;
            this.importButton.Text = "Import...";
            this.importButton.Click += new EventHandler(this.importButton_Click);
            this.openFileDialog.Filter = "Certificate Files (*.pem,*.cer,*.pfx)|*.pem;*.cer;*.pfx";
            this.openFileDialog.ShowReadOnly = true;
            this.removeButton.Anchor = (AnchorStyles.Bottom | AnchorStyles.Left);
            this.removeButton.Location = new Point(104, 336);
            this.removeButton.Name = "removeButton";
            this.removeButton.TabIndex = 2;
            this.removeButton.Text = "Remove";
            this.removeButton.Click += new EventHandler(this.removeButton_Click);
            this.locationComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            this.locationComboBox.Location = new Point(16, 32);
            this.locationComboBox.Name = "locationComboBox";
            this.locationComboBox.Size = new Size(256, 21);
            this.locationComboBox.TabIndex = 3;
            this.locationComboBox.SelectedIndexChanged += new EventHandler(this.locationComboBox_SelectedIndexChanged);
            this.locationLabel.Location = new Point(16, 19);
            this.locationLabel.Name = "locationLabel";
            this.locationLabel.TabIndex = 5;
            this.locationLabel.Text = "Location";
            this.nameComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            this.nameComboBox.Location = new Point(288, 32);
            this.nameComboBox.Name = "nameComboBox";
            this.nameComboBox.Size = new Size(256, 21);
            this.nameComboBox.TabIndex = 6;
            this.nameComboBox.SelectedIndexChanged += new EventHandler(this.nameComboBox_SelectedIndexChanged);
            this.nameLabel.Location = new Point(288, 19);
            this.nameLabel.Name = "nameLabel";
            this.nameLabel.TabIndex = 8;
            this.nameLabel.Text = "Store Name";
            this.certificatesLabel.Location = new Point(16, 91);
            this.certificatesLabel.Name = "certificatesLabel";
            this.certificatesLabel.TabIndex = 9;
            this.certificatesLabel.Text = "Certificates";
            this.locationDescLabel.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Italic, GraphicsUnit.Point, 0);
            this.locationDescLabel.Location = new Point(24, 56);
            this.locationDescLabel.Name = "locationDescLabel";
            this.locationDescLabel.Size = new Size(248, 32);
            this.locationDescLabel.TabIndex = 10;
            this.locationDescLabel.Text = "locationDescLabel";
            this.nameDescLabel.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Italic, GraphicsUnit.Point, 0);
            this.nameDescLabel.Location = new Point(296, 56);
            this.nameDescLabel.Name = "nameDescLabel";
            this.nameDescLabel.Size = new Size(248, 32);
            this.nameDescLabel.TabIndex = 11;
            this.nameDescLabel.Text = "nameDescLabel";
            this.closeButton.Anchor = (AnchorStyles.Bottom | AnchorStyles.Right);
            this.closeButton.Location = new Point(464, 336);
            this.closeButton.Name = "closeButton";
            this.closeButton.TabIndex = 12;
            this.closeButton.Text = "Close";
            this.closeButton.Click += new EventHandler(this.closeButton_Click);
            base.AutoScaleBaseSize = new Size(5, 13);
            base.ClientSize = new Size(560, 374);
            base.Controls.Add(this.closeButton);
            base.Controls.Add(this.nameDescLabel);
            base.Controls.Add(this.locationDescLabel);
            base.Controls.Add(this.nameComboBox);
            base.Controls.Add(this.nameLabel);
            base.Controls.Add(this.locationComboBox);
            base.Controls.Add(this.removeButton);
            base.Controls.Add(this.importButton);
            base.Controls.Add(this.certListView);
            base.Controls.Add(this.locationLabel);
            base.Controls.Add(this.certificatesLabel);
            base.Icon = (Icon)resourceManager.GetObject("$this.Icon");
            base.MinimizeBox = false;
            base.MinimumSize = new Size(568, 408);
            base.Name = "CertForm";
            base.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Certificate Management";
            base.Load += new EventHandler(this.CertForm_Load);
            base.ResumeLayout(false);
        }

        /// <summary>
        /// Reloads when the form is shown, even though the constructor's selections have already
        /// loaded the list once.
        /// </summary>
        private void CertForm_Load(object sender, EventArgs e)
        {
            this.RefreshCertificates();
        }

        private void RefreshCertificates()
        {
            this.LoadCertificates(null);
        }

        /// <summary>
        /// Rebuilds the list for the currently selected location and store, marking as selected
        /// every row whose Name equals that of the given certificate. Pass null to select nothing.
        /// </summary>
        private void LoadCertificates(ProFTPCertificate selected)
        {
            try
            {
                // The list is cleared first, so if GetCertificates throws, the list stays empty or
                // only partly filled rather than showing the previous store.
                this.certListView.Items.Clear();
                // During construction only one box may have a selection, and both are needed to
                // address a store.
                if (this.locationComboBox.SelectedItem != null && this.nameComboBox.SelectedItem != null)
                {
                    ProFTPCertificate[] certificates = ProFTPCertificate.GetCertificates(this.GetSelectedLocation(), this.GetSelectedStoreName());
                    foreach (ProFTPCertificate proFTPCertificate in certificates)
                    {
                        ListViewItem listViewItem = new ListViewItem(proFTPCertificate.Name);
                        listViewItem.SubItems.Add(proFTPCertificate.IssuerName);
                        // The date is formatted as a short date in the current culture.
                        listViewItem.SubItems.Add(proFTPCertificate.ExpirationDate.ToShortDateString());
                        // removeButton_Click casts Tag back to ProFTPCertificate, so every row
                        // must carry its certificate here.
                        listViewItem.Tag = proFTPCertificate;
                        listViewItem.ImageIndex = 0;
                        this.certListView.Items.Add(listViewItem);
                        // Matching is by Name only, so several certificates with the same subject
                        // name would all be selected.
                        if (selected != null && selected.Name == proFTPCertificate.Name)
                        {
                            listViewItem.Selected = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(this, "Error opening certificate store: " + ex.Message, "Error Opening Certificate Store", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        /// <summary>
        /// Reads a certificate from a user-chosen file, imports it into the selected store and
        /// reloads the list with the new certificate highlighted.
        /// </summary>
        private void importButton_Click(object sender, EventArgs e)
        {
            try
            {
                if (this.openFileDialog.ShowDialog(this) == DialogResult.OK)
                {
                    ProFTPCertificate proFTPCertificate = null;
                    // The extension is upper-cased so ".pem" and ".Pem" both match. A file with no
                    // extension gives an empty string and reaches the default branch.
                    switch (Path.GetExtension(this.openFileDialog.FileName).ToUpper())
                    {
                        case ".PEM":
                            proFTPCertificate = ProFTPCertificate.CreateFromPEM(this.openFileDialog.FileName);
                            break;
                        case ".CER":
                            proFTPCertificate = ProFTPCertificate.CreateFromCER(this.openFileDialog.FileName);
                            break;
                        case ".PFX":
                            {
                                PfxPasswordForm passwordForm = new PfxPasswordForm();
                                passwordForm.Text = "Please enter the password of the PFX File";
                                // If the password dialog is cancelled, the certificate stays null
                                // and nothing is imported.
                                if (passwordForm.ShowDialog(this) == DialogResult.OK)
                                {
                                    proFTPCertificate = ProFTPCertificate.CreateFromPFX(this.openFileDialog.FileName, passwordForm.Password);
                                }
                                break;
                            }
                        default:
                            System.Windows.Forms.MessageBox.Show(this, "Unrecognized file-extension '" + Path.GetExtension(this.openFileDialog.FileName) + "'.", "Could not read file", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                            break;
                    }
                    // The certificate is null after cancelling the password dialog or after an
                    // unrecognized extension, and both cases skip the import.
                    if (proFTPCertificate != null)
                    {
                        ProFTPCertificate.ImportIntoStore(proFTPCertificate, this.GetSelectedLocation(), this.GetSelectedStoreName());
                        this.LoadCertificates(proFTPCertificate);
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors from parsing the file are also reported here under the "opening
                // certificate store" wording.
                System.Windows.Forms.MessageBox.Show(this, "Error opening certificate store: " + ex.Message, "Error Opening Certificate Store", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        /// <summary>
        /// Removes the selected rows from the store, asking about each in turn. Yes removes it, No
        /// skips it, and Cancel stops the loop, leaving earlier removals in place.
        /// </summary>
        private void removeButton_Click(object sender, EventArgs e)
        {
            try
            {
                if (this.certListView.SelectedItems.Count > 0)
                {
                    // The list view itself is not changed inside the loop, so SelectedItems stays
                    // stable while it is enumerated. Rows disappear only in the refresh that
                    // follows.
                    foreach (ListViewItem listViewItem in this.certListView.SelectedItems)
                    {
                        bool proceed = true;
                        ProFTPCertificate proFTPCertificate = (ProFTPCertificate)listViewItem.Tag;
                        DialogResult dialogResult = System.Windows.Forms.MessageBox.Show(this, "Are you sure you would like to remove the certificate, \"" + proFTPCertificate.Name + "\"?", "Removing Certificate", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
                        switch (dialogResult)
                        {
                            case DialogResult.Yes:
                                ProFTPCertificate.RemoveFromStore(proFTPCertificate, this.GetSelectedLocation(), this.GetSelectedStoreName());
                                break;
                            case DialogResult.Cancel:
                                proceed = false;
                                break;
                        }
                        if (!proceed)
                        {
                            break;
                        }
                    }
                    // The refresh runs after every answer combination, including Cancel on the
                    // first item.
                    this.RefreshCertificates();
                }
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(this, "Error opening certificate store: " + ex.Message, "Error Opening Certificate Store", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        private void locationComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (this.locationComboBox.SelectedItem != null)
            {
                // The lookup key is the enum value unwrapped from the selected ComboItem, matching
                // the keys stored by the constructor.
                this.locationDescLabel.Text = (string)this.locationDescriptions[this.GetSelectedLocation()];
                this.RefreshCertificates();
            }
        }

        private void nameComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (this.nameComboBox.SelectedItem != null)
            {
                this.nameDescLabel.Text = (string)this.nameDescriptions[this.GetSelectedStoreName()];
                this.RefreshCertificates();
            }
        }

        private void closeButton_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// There is no null check here: this assumes a selection exists. The selection handlers and
        /// LoadCertificates test SelectedItem first, and the import and remove handlers rely on the
        /// constructor having set index 0.
        /// </summary>
        private ProFTPStoreLocation GetSelectedLocation()
        {
            return (ProFTPStoreLocation)((ComboItem)this.locationComboBox.SelectedItem).GetWrapped();
        }

        private ProFTPStoreName GetSelectedStoreName()
        {
            return (ProFTPStoreName)((ComboItem)this.nameComboBox.SelectedItem).GetWrapped();
        }

        /// <summary>
        /// Each row's Tag holds the ProFTPCertificate it displays.
        /// </summary>
        private ListView certListView;

        private ColumnHeader issuedToColumn;

        private ColumnHeader issuedByColumn;

        private ColumnHeader expirationColumn;

        private Button importButton;

        private OpenFileDialog openFileDialog;

        private Button removeButton;

        private IContainer components;

        private ImageList certImageList;

        private ComboBox locationComboBox;

        private ComboBox nameComboBox;

        private Label locationDescLabel;

        private Label nameDescLabel;

        /// <summary>
        /// Keys are ProFTPStoreLocation values and values are the description strings shown in
        /// locationDescLabel.
        /// </summary>
        private Hashtable locationDescriptions;

        private Label certificatesLabel;

        private Label locationLabel;

        private Label nameLabel;

        private Button closeButton;

        /// <summary>
        /// Keys are ProFTPStoreName values and values are the description strings shown in
        /// nameDescLabel.
        /// </summary>
        private Hashtable nameDescriptions;
    }
}
