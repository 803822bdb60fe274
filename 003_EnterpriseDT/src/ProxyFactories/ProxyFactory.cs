/*
 * Builds a proxy connection from proxy settings or from a SOCKS context. It first checks that an
 * address and a non-negative port are set, then picks the connection type.
 */
using EnterpriseDT.Net.Proxy;
using LicenseKeys;
using uwE00okyOFRfy7vTwhT;
using cM8FbTpMOsNAkVSCRnG;
using iLMeE7k345uPU2gGQu2;
using EnterpriseDT.Util.Logging;
using EnterpriseDT.Util.License;
using EnterpriseDT.Util.Socks;

namespace ProxyFactories
{
	internal class ProxyFactory
	{
		internal static ProxyConnection CreateProxyConnection(ProxySettings settings)
		{
			if (settings.ProxyAddress == null)
			{
				throw new EnterpriseDT.Net.Ftp.FTPException("Proxy address not set.");
			}
			if (settings.ProxyPort < 0)
			{
				throw new EnterpriseDT.Net.Ftp.FTPException("Proxy port-number not set.");
			}
			// Address and port are checked first, so a NoProxy setting with no address reports the
			// missing address. A port of zero passes, and any type other than Http or NoProxy gets
			// a socket connection.
			if (settings.ProxyType == ProxyType.Http)
			{
				return new HttpProxyConnection(settings);
			}
			if (settings.ProxyType == ProxyType.NoProxy)
			{
				throw new EnterpriseDT.Net.Ftp.FTPException("No proxy requested.");
			}
			return new SocketProxyConnection(settings);
		}

		internal static ProxyConnection CreateSocksConnection(SocksContext context)
		{
			if (context.ProxyAddress == null)
			{
				throw new EnterpriseDT.Net.Ftp.FTPException("SOCKS proxy address not set.");
			}
			if (context.ProxyPort < 0)
			{
				throw new EnterpriseDT.Net.Ftp.FTPException("SOCKS proxy port-number not set.");
			}
			return new SocketProxyConnection(context);
		}
	}
}
