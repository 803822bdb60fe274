/*
 * Modal prompt that collects one password. When the form is shown modally, OK and Cancel each
 * close it with their DialogResult, and Enter and Escape trigger them as the accept and cancel
 * buttons. The caller then reads the typed text through Password. A checkbox switches the text box
 * between masked and plain display. GetPasswordLabel hands out the label so callers can change its
 * wording.
 */
namespace PasswordDialogs {
    using System;
    using System.Drawing;
    using System.ComponentModel;
    using System.Windows.Forms;

    /// <summary>
    /// Dialog that prompts for a password.
    /// </summary>
    [System.Obsolete("This component is no longer supported.")]
    internal class PasswordForm : System.Windows.Forms.Form {
        private System.Windows.Forms.Button okButton;
        private System.Windows.Forms.Button cancelButton;
        private System.Windows.Forms.Label passwordLabel;
        private System.Windows.Forms.TextBox passwordTextBox;
        private System.Windows.Forms.CheckBox showCharCheckBox;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components;

        public PasswordForm() {
            // Required for Windows Form Designer support
            InitializeComponent();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing) {
            if (disposing) {
                if (components != null) {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
 
        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            okButton = new System.Windows.Forms.Button();
            cancelButton = new System.Windows.Forms.Button();
            passwordLabel = new System.Windows.Forms.Label();
            passwordTextBox = new System.Windows.Forms.TextBox();
            showCharCheckBox = new System.Windows.Forms.CheckBox();
            this.SuspendLayout();

            // 
            // passwordLabel
            // 
            passwordLabel.Location = new System.Drawing.Point(168, 16);
            passwordLabel.Name = "passwordLabel";
            passwordLabel.TabIndex = 0;
            passwordLabel.Text = "Password:";

            // 
            // passwordTextBox
            // 
            passwordTextBox.Location = new System.Drawing.Point(168, 32);
            passwordTextBox.Name = "passwordTextBox";
            passwordTextBox.PasswordChar = '*';
            passwordTextBox.TabIndex = 1;
            passwordTextBox.Text = "";

            // 
            // showCharCheckBox
            // 
            showCharCheckBox.Location = new System.Drawing.Point(168, 56);
            showCharCheckBox.Name = "showCharCheckBox";
            showCharCheckBox.Size = new System.Drawing.Size(120, 24);
            showCharCheckBox.TabIndex = 2;
            showCharCheckBox.Text = "Show Characters";
            showCharCheckBox.CheckedChanged += new System.EventHandler(showCharCheckBox_CheckedChanged);

            // 
            // okButton
            // 
            okButton.DialogResult = System.Windows.Forms.DialogResult.OK;
            okButton.Location = new System.Drawing.Point(136, 96);
            okButton.Name = "okButton";
            okButton.TabIndex = 3;
            okButton.Text = "&OK";

            // 
            // cancelButton
            // 
            cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            cancelButton.Location = new System.Drawing.Point(224, 96);
            cancelButton.Name = "cancelButton";
            cancelButton.TabIndex = 4;
            cancelButton.Text = "&Cancel";

            // 
            // PasswordForm
            // 
            AcceptButton = okButton;
            AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            CancelButton = cancelButton;
            ClientSize = new System.Drawing.Size(440, 134);
            Controls.Add(cancelButton);
            Controls.Add(okButton);
            Controls.Add(showCharCheckBox);
            Controls.Add(passwordTextBox);
            Controls.Add(passwordLabel);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            Name = "PasswordForm";
            StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            ResumeLayout(false);
        }
        #endregion

        private void showCharCheckBox_CheckedChanged(object sender, System.EventArgs e) {
            if (showCharCheckBox.Checked) {
                // A PasswordChar of '\0' turns masking off, so the typed characters are shown as
                // they are.
                passwordTextBox.PasswordChar = '\0';
            } else {
                passwordTextBox.PasswordChar = '*';
            }
        }

        public override string Text {
            get {
                return base.Text;
            }
            set {
                base.Text = value;
            }
        }
        /// <summary>
        /// Returns the live label control, not a copy, so changes made by the caller appear on the
        /// form.
        /// </summary>
        public System.Windows.Forms.Label GetPasswordLabel() {
            return passwordLabel;
        }
        /// <summary>
        /// Reads and writes the text box directly, so setting it before showing the dialog prefills
        /// the field.
        /// </summary>
        public string Password {
            get {
                return passwordTextBox.Text;
            }
            set {
                passwordTextBox.Text = value;
            }
        }
    } // end of PasswordForm
} // end of PasswordDialogs
