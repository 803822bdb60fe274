using System;
using System.Collections;
using EnterpriseDT.Net.Ftp;

namespace FtpMessageLog
{
	/// <summary>
	/// Records all messages sent to an FTPMessageListener.
	/// </summary>
	internal class MessageLog
	{
		/// <summary>
		/// List of FTP messages received
		/// </summary>
		private ArrayList messages;

		/// <summary>
		/// Default constructor
		/// </summary>
		public MessageLog ()
		{
			initRecorder();
		}

		/// <summary>
		/// Initialize recorder
		/// </summary>
		private void initRecorder()
		{
			// init vars
			this.messages = new ArrayList(2);
		}

		/// <summary>
		/// Return the messages record.
		/// </summary>
		virtual public String[] GetMessages()
		{
			return (String[])messages.ToArray(typeof(String));
		}

		/// <summary>
		/// Response delivered to the listener
		/// </summary>
		public void OnMessageReceived(Object sender, FTPMessageEventArgs e)
		{
			// Sent and received messages share one list in arrival order, with no marker telling
			// them apart.
			messages.Add(e.Message);
		}

		/// <summary>
		/// Message delivered to the listener
		/// </summary>
		public void OnMessageSent(Object sender, FTPMessageEventArgs e)
		{
			messages.Add(e.Message);
		}

        /// <summary>
        /// Clears the recorded messages.
        /// </summary>
        public void Clear()
        {
            messages.Clear();
        }
	}
}
