// Missing core of 003, written from its caller (EnterpriseDT/Net/Ftp/Design/CertForm.cs): the combo
// box item that wraps a value with its caption, and the password prompt used for PFX files.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace EnterpriseDT.Net.Ftp.Design
{
    /// <summary>A combo box entry: the caption shown and the value it stands for.</summary>
    internal class ComboItem
    {
        private readonly string text;
        private readonly object wrapped;

        public ComboItem(string text, object wrapped)
        {
            this.text = text;
            this.wrapped = wrapped;
        }

        public object Wrapped { get { return wrapped; } }

        public override string ToString()
        {
            return text;
        }
    }

    /// <summary>Asks for a password (masked); the caption is set by the caller through Text.</summary>
    internal class PasswordDialog : Form
    {
        private readonly TextBox passwordBox = new TextBox();

        public PasswordDialog()
        {
            Label label = new Label { Text = "Password:", Location = new Point(12, 15), AutoSize = true };
            passwordBox.Location = new Point(90, 12);
            passwordBox.Size = new Size(200, 20);
            passwordBox.UseSystemPasswordChar = true;
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(134, 45), Size = new Size(75, 23) };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(215, 45), Size = new Size(75, 23) };
            Controls.AddRange(new Control[] { label, passwordBox, ok, cancel });
            AcceptButton = ok;
            CancelButton = cancel;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(304, 80);
        }

        public string Password { get { return passwordBox.Text; } }
    }
}
