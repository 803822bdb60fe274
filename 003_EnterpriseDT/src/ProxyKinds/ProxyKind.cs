/*
 * Selects a proxy type: none, SOCKS4 or SOCKS5, numbered zero to two.
 */
namespace ProxyKinds
{
	internal enum ProxyKind
	{
		None = 0,
		Socks4 = 1,
		Socks5 = 2
	}
}
