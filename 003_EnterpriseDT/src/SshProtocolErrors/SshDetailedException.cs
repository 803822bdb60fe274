/*
 * An SSHException that also carries a separate details string, which GetDetails returns.
 */
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;

namespace SshProtocolErrors
{

	internal class SshDetailedException : SSHException
	{
		private string details;

		public SshDetailedException(string message, string details) : base(message)
		{
			this.details = details;
		}

		public string GetDetails()
		{
			return details;
		}
	}
}
