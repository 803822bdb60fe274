/*
 * Handles callbacks from an SSH connection. It writes debug, ignore, unknown-message and error
 * events to one static logger, and sets a flag when the connection closes, which
 * IsConnectionClosed reports. It answers prompts from a prompt/response list given to
 * SetAuthPrompts. If no list has been set, it returns no answers.
 */
using System;

namespace App.Ssh
{
	internal class SshConnectionReceiver : SshConnections.SshConnectionBase
	{
		private static EnterpriseDT.Util.Debug.Logger log;

		private EnterpriseDT.Net.Ftp.Ssh.SSHAuthPrompt[] authPrompts;

		private bool closed;

		internal SshConnectionReceiver()
		{
		}

		internal bool IsConnectionClosed()
		{
			return closed;
		}

		internal EnterpriseDT.Net.Ftp.Ssh.SSHAuthPrompt[] GetAuthPrompts()
		{
			return authPrompts;
		}

		internal void SetAuthPrompts(EnterpriseDT.Net.Ftp.Ssh.SSHAuthPrompt[] prompts)
		{
			authPrompts = prompts;
		}

		public void OnDebugMessage(bool alwaysDisplay, byte[] message)
		{
			log.Debug("SSH_MSG_DEBUG message received [" + System.Text.Encoding.ASCII.GetString(message) + "]");
		}

		public void OnIgnoreMessage(byte[] data)
		{
			log.Debug("SSH_MSG_IGNORE message received");
		}

		/// <summary>
		/// Each incoming prompt takes the response of the first stored pair whose Prompt text
		/// appears in it, ignoring case. For example, "Enter Password:" matches a stored
		/// "password". A prompt with no match adds nothing, so the result can be shorter than
		/// prompts.
		/// </summary>
		public string[] GetPromptResponses(string[] prompts)
		{
			if (authPrompts == null)
			{
				return new string[0];
			}
			System.Collections.ArrayList arrayList = new System.Collections.ArrayList();
			for (int i = 0; i < prompts.Length; i++)
			{
				for (int j = 0; j < authPrompts.Length; j++)
				{
					if (prompts[i].ToUpper().IndexOf(authPrompts[j].Prompt.ToUpper()) >= 0)
					{
						arrayList.Add(authPrompts[j].Response);
						break;
					}
				}
			}
			return (string[])arrayList.ToArray(typeof(string));
		}

		public virtual void OnError(System.Exception ex, string message)
		{
			log.Error(message, ex);
		}

		public virtual void OnConnectionClosed(int reasonCode, string description)
		{
			closed = true;
			log.Debug("Connection closed: " + description + " (code=" + reasonCode + ")");
		}

		public void OnUnknownMessage(byte messageType, byte[] payload)
		{
			log.Debug("Unknown Message " + messageType);
		}

		public SshConnectionConfig.SshConnectionOptions CreateConnectionOptions(string host, int port, string proxyHost, int proxyPort)
		{
			// All four arguments are ignored, so every call returns the same fixed options.
			return new SshConnectionConfig.SshConnectionOptions
			{
				HvMtDACv2d = false, 
				jootn1b7SE = null, 
				frTtBma79C = 0, 
				IZEt0INGMB = null
			};
		}

		public void OnSessionEvent(SshSessionEvents.SshSessionArgs args, SshEventSources.SshEventSource source)
		{
		}

		static SshConnectionReceiver()
		{
			// Runs once per type, so every instance shares this logger.
			log = EnterpriseDT.Util.Debug.Logger.GetLogger("SSHConnectionReceiver");
		}
	}
}
