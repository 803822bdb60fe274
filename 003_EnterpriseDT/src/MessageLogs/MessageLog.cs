using System.Collections;
using EnterpriseDT.Net.Ftp;

namespace MessageLogs
{
	/// <summary>
	/// Logs events raised from within the EnterpriseDT.Net.Ftp classes
	/// </summary>
	internal class MessageLog {
		/// <summary>
		/// Message and reply events both append here in arrival order until ClearMessages is
		/// called.
		/// </summary>
		ArrayList messages;

		public MessageLog()	{			
			Init();
		}

		private void Init() {
			messages = new ArrayList(2);
		}

		/// <summary>
		/// Returns the underlying queued messages in an array object		
		/// </summary>
		public virtual string[] GetMessages() {
			// Returns a copy, so later events do not change an array already returned.
			return (string[]) messages.ToArray(typeof(string));
		}

		public void HandleMessageEvent(object sender, FTPMessageEventArgs e) {			
			messages.Add(e.Message);
		}

		public void HandleReplyEvent(object sender, FTPMessageEventArgs e) {			
			messages.Add(e.Message);
		}

		public void ClearMessages() {			
			messages.Clear();
		}
	}
}
