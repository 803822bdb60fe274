using System;
using System.Net;
using System.IO;
using EnterpriseDT.Net;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Proxy;
using EnterpriseDT.Util.Debug;

namespace App.Proxying
{
	/// <summary>
	/// Base implementation for ProxyConnectors. ProxyConnectors can be used to
	/// extend the use of the FTP client beyond conventional addressable network
	/// connections. For example a ProxyConnector can be used to traverse firewalls
	/// or connect via intermediate hosts aka proxies.
	/// </summary>
	internal abstract class ProxyConnector
	{
		private static readonly Logger log;
		
		/// <summary> The proxy settings </summary>
		protected ProxySettings Settings;
		
		/// <summary> The default local socket address </summary>
		protected IPEndPoint LocalEndPoint;
		
		/// <summary> The remote host </summary>
		protected string RemoteHost;
		
		/// <summary> The port or -1 if not set </summary>
		protected int Port = - 1;
		
		
		/// <summary> Returns a new instance of ProxyConnector with the specified
		/// proxy ProxySettings.
		/// </summary>
		/// <param name="settings">The proxy settings.
		/// </param>
		/// <exception cref="IOException">If the settings are null.
		/// </exception>
		public ProxyConnector(ProxySettings settings)
		{
			// A null argument throws IOException before anything is stored, so connectors built
			// through this constructor always hold settings.
			if (settings == null)
			{
				throw new IOException("ProxySettings argument is null.");
			}

			this.Settings = settings;
			// The static constructor has already assigned log before any instance constructor
			// runs, so this call has a logger.
			log.Debug("ProxySettings: " + settings.ToString());
		}
		
		/// <summary>
		/// Subclasses must supply both Connect overloads; Listen and Accept are optional and throw
		/// NotSupportedException unless overridden.
		/// </summary>
		public abstract void  Connect(BaseSocket socket, System.Net.IPAddress address, int port);
		
		public abstract void  Connect(BaseSocket socket, System.String host, int port);

		public virtual void  Listen(BaseSocket socket, System.Net.IPAddress address)
		{
			throw new System.NotSupportedException("Listen() not implemented for this connector");
		}
		
		public virtual void  Listen(BaseSocket socket, System.String host)
		{
			throw new System.NotSupportedException("Listen() not implemented for this connector");
		}
		
		public virtual void  Listen(BaseSocket socket)
		{
			throw new System.NotSupportedException("Listen() not implemented for this connector");
		}
		
		public virtual void  Accept(BaseSocket socket)
		{
			throw new System.NotSupportedException("Accept() not implemented for this connector");
		}
		
		
		/// <returns> Returns the proxy ProxySettings.
		/// </returns>
		public ProxySettings GetProxySettings()
		{
			return Settings;
		}
		
		/// <param name="endPoint">The new default local socket address.
		/// </param>
		public void SetLocalEndPoint(System.Net.IPEndPoint endPoint)
		{
			// Stored without checks; null is accepted and is what GetLocalEndPoint returns until
			// an endpoint is set.
			this.LocalEndPoint = endPoint;
		}
		
		/// <returns> Returns the local socket address.
		/// </returns>
		public System.Net.IPEndPoint GetLocalEndPoint()
		{
			return LocalEndPoint;
		}
		
		/// <summary> Returns the remote host.
		/// </summary>
		public System.String GetRemoteHost()
		{
			return RemoteHost;
		}
		
		/// <summary> Returns the port or -1 if not set.
		/// </summary>
		public int GetPort()
		{
			return Port;
		}
		
		/// <summary>
		/// Skips the null check, so Settings stays null and Port stays -1 for connectors created
		/// this way.
		/// </summary>
		public ProxyConnector()
		{
		}
		static ProxyConnector()
		{
			log = Logger.GetLogger("ProxyConnector");
		}
	}
}
