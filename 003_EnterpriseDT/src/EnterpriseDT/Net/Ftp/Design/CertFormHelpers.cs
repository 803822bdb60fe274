// Missing core of 003, written from its caller (EnterpriseDT/Net/Ftp/Design/CertForm.cs): the combo
// box item that wraps a value with its caption. (The password prompt it uses is
// PasswordDialogs.PasswordForm, under the name PasswordDialog.)
using System;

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
}
