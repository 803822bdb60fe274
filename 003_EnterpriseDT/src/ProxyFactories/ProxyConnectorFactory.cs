/*
 * Validates proxy settings and picks the connector class. HTTP settings get an HttpProxyConnector,
 * NoProxy is refused, and every other proxy type falls through to SocksConnector.
 */
using EnterpriseDT.Net;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Proxy;
using EnterpriseDT.Util.Socks;
using IbDDYnXsfmENDhWtUaMv;
using Contracts;
using Proxies;

namespace ProxyFactories
{
	internal class ProxyConnectorFactory
	{
		internal static ProxyConnector CreateProxyConnector(ProxySettings settings)
		{
			// The address and port checks run before the type check. So NoProxy settings without
			// an address report the missing address rather than that no proxy was requested, and
			// port 0 passes.
			if (settings.ProxyAddress == null)
			{
				throw new FTPException("Proxy address not set.");
			}
			if (settings.ProxyPort < 0)
			{
				throw new FTPException("Proxy port-number not set.");
			}
			if (settings.ProxyType == ProxyType.Http)
			{
				return new HttpProxyConnector(settings);
			}
			if (settings.ProxyType == ProxyType.NoProxy)
			{
				throw new FTPException("No proxy requested.");
			}
			return new SocksConnector(settings);
		}

		internal static ProxyConnector CreateSocksConnector(SocksContext context)
		{
			if (context.ProxyAddress == null)
			{
				throw new FTPException("SOCKS proxy address not set.");
			}
			if (context.ProxyPort < 0)
			{
				throw new FTPException("SOCKS proxy port-number not set.");
			}
			return new SocksConnector(context);
		}
	}
}
