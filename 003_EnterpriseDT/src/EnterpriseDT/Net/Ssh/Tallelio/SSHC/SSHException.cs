using System;

namespace EnterpriseDT.Net.Ssh.Tallelio.SSHC;

/// <remarks>
/// Exception class for SSH connection errors
/// </remarks>
[Serializable]
internal class SSHException : Exception
{
	/// <remarks>
	/// Constructor of the exception - store message and data
	/// </remarks>
	public SSHException(string msg, byte[] data)
		: base(msg)
	{
		// Kept alongside the message. No accessor exposes it.
		_data = data;
	}

	/// <remarks>
	/// Constructor of the exception - store message only
	/// </remarks>
	public SSHException(string msg)
		: base(msg)
	{
	}

	private byte[] _data;
}
