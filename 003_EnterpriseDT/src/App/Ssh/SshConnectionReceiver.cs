using System;
using System.Runtime.CompilerServices;

namespace App.Ssh
{
	internal class SshConnectionReceiver : VTC7NpyOgtpMPT66gM.SshConnectionBase
	{
		private static EnterpriseDT.Util.Debug.Logger log;

		private EnterpriseDT.Net.Ftp.Ssh.SSHAuthPrompt[] authPrompts;

		private bool closed;

		[MethodImpl(MethodImplOptions.NoInlining)]
		internal SshConnectionReceiver()
		{
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		internal bool IsConnectionClosed()
		{
			return closed;
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		internal EnterpriseDT.Net.Ftp.Ssh.SSHAuthPrompt[] GetAuthPrompts()
		{
			return authPrompts;
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		internal void SetAuthPrompts(EnterpriseDT.Net.Ftp.Ssh.SSHAuthPrompt[] prompts)
		{
			authPrompts = prompts;
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		public void OnDebugMessage(bool alwaysDisplay, byte[] message)
		{
			// The payload is decoded as ASCII; bytes outside that range come out as '?' in the
			// log.
			log.Debug("SSH_MSG_DEBUG message received [" + System.Text.Encoding.ASCII.GetString(message) + "]");
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		public void OnIgnoreMessage(byte[] data)
		{
			log.Debug("SSH_MSG_IGNORE message received");
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		public string[] GetPromptResponses(string[] prompts)
		{
			if (authPrompts == null)
			{
				// With no stored pairs, every prompt gets an empty answer array rather than null.
				return new string[0];
			}
			System.Collections.ArrayList arrayList = new System.Collections.ArrayList();
			// A server prompt with no matching pair adds nothing, so the result can be shorter
			// than prompts and no longer lines up with it by index.
			for (int i = 0; i < prompts.Length; i++)
			{
				for (int j = 0; j < authPrompts.Length; j++)
				{
					// Matching is case-insensitive and by substring: a stored prompt "password"
					// matches a server prompt "Password for user:". The first stored pair that
					// matches wins, so order in authPrompts sets precedence.
					if (prompts[i].ToUpper().IndexOf(authPrompts[j].Prompt.ToUpper()) >= 0)
					{
						arrayList.Add(authPrompts[j].Response);
						break;
					}
				}
			}
			return (string[])arrayList.ToArray(typeof(string));
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual void OnError(System.Exception ex, string message)
		{
			log.Error(message, ex);
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual void OnConnectionClosed(int reasonCode, string description)
		{
			// The flag is set before logging, so IsConnectionClosed reports true even if building
			// the message throws.
			closed = true;
			log.Debug("Connection closed: " + description + " (code=" + reasonCode + ")");
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		public void OnUnknownMessage(byte messageType, byte[] payload)
		{
			log.Debug("Unknown Message " + messageType);
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		public gsoqQLNzbmXTxpC7x4M.SshConnectionOptions CreateConnectionOptions(string host, int port, string proxyHost, int proxyPort)
		{
			return new gsoqQLNzbmXTxpC7x4M.SshConnectionOptions
			{
				HvMtDACv2d = false, 
				jootn1b7SE = null, 
				frTtBma79C = 0, 
				IZEt0INGMB = null
			};
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		public void OnSessionEvent(uSyqNLrrUBtwW7oFvWW.SshSessionArgs args, FyQGLVrlOFIkHC5eI1S.SshEventSource source)
		{
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		static SshConnectionReceiver()
		{
			// Static loggers are created once per type, before any instance method can log.
			log = EnterpriseDT.Util.Debug.Logger.GetLogger("SSHConnectionReceiver");
		}
	}
}
