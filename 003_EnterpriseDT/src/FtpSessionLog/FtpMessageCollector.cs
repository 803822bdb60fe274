/*
 * Gathers FTP message strings in arrival order. Both handler methods append e.Message to one
 * shared list, which GetMessages copies out and ClearMessages empties.
 */
using System;
using System.Collections;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Util.Debug;

namespace FtpSessionLog
{
    class FtpMessageCollector
    {
        private ArrayList messages;

        public FtpMessageCollector()
        {
            Initialize();
        }

        private void Initialize()
        {
            messages = new ArrayList(2);
        }

        public virtual String[] GetMessages()
        {
            // Builds a new array on each call, so messages added later do not change it; an empty
            // list gives a zero-length array.
            return (String[])messages.ToArray(typeof(System.String));
        }

        public void OnFtpMessageLogged(object sender, FTPMessageEventArgs e)
        {
            messages.Add(e.Message);
        }

        public void OnFtpMessageReceived(object sender, FTPMessageEventArgs e)
        {
            messages.Add(e.Message);
        }

        public void ClearMessages()
        {
            messages.Clear();
        }
    }
}
