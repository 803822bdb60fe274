/*
 * An SSH error that also carries the raw text the server sent, which GetServerResponse returns.
 */
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;

namespace ProtocolErrors;

internal class BlockedConnectionException : SSHException
{
	public BlockedConnectionException(string message, string response)
		: base(message)
	{
		serverResponse = response;
	}

	public string GetServerResponse()
	{
		return serverResponse;
	}

	private string serverResponse;
}
