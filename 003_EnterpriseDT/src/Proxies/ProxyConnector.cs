/*
 * Defines the shared base for proxy connectors: a subclass must implement both Connect overloads,
 * while Listen and Accept fail with NotSupportedException unless overridden. The settings, the
 * proxy end point and the proxy address and port are kept here in protected fields, so subclasses
 * can read and fill them.
 */
using EnterpriseDT.Net;
using EnterpriseDT.Util.Debug;
using EnterpriseDT.Util.Socks;
using System.IO;
using System.Net;
using EnterpriseDT.Net.Proxy;
using System;
using EnterpriseDT.Net.Ftp;

namespace Proxies
{
	internal abstract class ProxyConnector
	{
		/// <summary>
		/// Rejects null settings with an IOException before storing them, so a connector built this
		/// way always has settings to log and return.
		/// </summary>
		public ProxyConnector(ProxySettings settings)
		{
			if (settings == null)
			{
				throw new IOException("ProxySettings argument is null.");
			}
			this.settings = settings;
			ProxyConnector.log.Debug("ProxySettings: " + settings.ToString());
		}

		/// <summary>
		/// Leaves settings null, so ProxySettings then returns null.
		/// </summary>
		public ProxyConnector()
		{
		}

		public ProxySettings ProxySettings
		{
			get
			{
				return this.settings;
			}
		}

		public void ProxyEndPoint(IPEndPoint endPoint)
		{
			this.proxyEndPoint = endPoint;
		}

		public IPEndPoint ProxyEndPoint()
		{
			return this.proxyEndPoint;
		}

		public string ProxyAddress()
		{
			return this.proxyAddress;
		}

		public int ProxyPort()
		{
			return this.proxyPort;
		}

		public virtual void Listen(BaseSocket socket, IPAddress address)
		{
			throw new NotSupportedException("Listen() not implemented for this connector");
		}

		public virtual void Listen(BaseSocket socket, string address)
		{
			throw new NotSupportedException("Listen() not implemented for this connector");
		}

		public virtual void Listen(BaseSocket socket)
		{
			throw new NotSupportedException("Listen() not implemented for this connector");
		}

		public virtual void Accept(BaseSocket socket)
		{
			throw new NotSupportedException("Accept() not implemented for this connector");
		}

		public abstract void Connect(BaseSocket socket, IPAddress address, int port);

		public abstract void Connect(BaseSocket socket, string address, int port);

		protected ProxySettings settings;

		protected IPEndPoint proxyEndPoint;

		/// <summary>
		/// Null and -1 mark the address and port as unset until a subclass assigns them.
		/// </summary>
		protected string proxyAddress = null;

		protected int proxyPort = -1;

		private static readonly Logger log = Logger.GetLogger("ProxyConnector");
	}
}
