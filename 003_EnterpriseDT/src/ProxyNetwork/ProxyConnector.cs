using System;
using System.IO;
using System.Net;
using EnterpriseDT.Net;
using EnterpriseDT.Net.Proxy;
using EnterpriseDT.Util.Debug;

namespace ProxyNetwork
{
	/// <summary>
	/// Summary description for ProxyConnector.
	/// </summary>
	internal abstract class ProxyConnector
	{
		private static readonly Logger log = Logger.GetLogger("ProxyConnector");

		// the proxy settings
		protected ProxySettings proxySettings;

		// the IP end point for a non-named host
		protected IPEndPoint proxyEndPoint;

		// the name of the host to communicate with (null if IPAddress comm)
		protected string proxyHost;

		// the port to communicate with
		protected int proxyPort;	

		/// <summary>
		/// Connect to the specified host and port using the given BaseSocket
		/// </summary>
		/// <param name="socket">BaseSocket to connect from</param>
		/// <param name="address">Address to connect to</param>
		/// <param name="port">Port to connect to</param>
		public abstract void Connect(BaseSocket socket, IPAddress address, int port);

		/// <summary>
		/// Connect to the specified host and port using the given BaseSocket
		/// </summary>
		/// <param name="socket">BaseSocket to connect from</param>
		/// <param name="host">Name of host to connect to</param>
		/// <param name="port">Port to connect to</param>
		public abstract void Connect(BaseSocket socket, string host, int port);


		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="settings">Proxy settings to use</param>
		public ProxyConnector(ProxySettings settings)
		{
			// -1 marks a port that has not been set. Subclasses fill in the destination fields.
			proxyPort = -1;
			// A null argument is reported as an IOException, not an ArgumentNullException, so
			// callers catching I/O errors see it.
			if(settings == null)
				throw new IOException("ProxySettings argument is null.");
			proxySettings = settings;
			log.Debug("ProxySettings: " + settings.ToString());
		}

		/// <summary>
		/// For class inheritance constructors
		/// </summary>
		public ProxyConnector()
		{
			// This constructor leaves proxySettings null, so a subclass must set it before
			// ProxySettings is read.
			proxyPort = -1;
		}

		/// <summary>
		/// Returns the TCP ProxySettings for proxy connections
		/// </summary>
		/// <value></value>
		public ProxySettings ProxySettings
		{
			get { return proxySettings; }
		}


		/// <summary>
		/// Sets the destination by I.P address
		/// </summary>
		/// <param name="endPoint">Destination address</param>
		public void SetProxyEndPoint(IPEndPoint endPoint)
		{
			proxyEndPoint = endPoint;
		}


		/// <summary>
		/// Gets the destination by I.P address
		/// </summary>
		/// <returns></returns>
		public IPEndPoint GetProxyEndPoint()
		{
			return proxyEndPoint;
		}


		/// <summary>
		/// Gets the destination by hostname
		/// </summary>
		/// <returns></returns>
		public string GetProxyHost()
		{
			// Null when the destination was given as an address and not a host name.
			return proxyHost;
		}


		/// <summary>
		/// Gets the destination port number
		/// </summary>
		/// <returns></returns>
		public int GetProxyPort()
		{
			return proxyPort;
		}


		/// <summary>
		/// Stub method for listen, subclasses may provide an implementation
		/// </summary>
		/// <param name="socket"></param>
		/// <param name="address"></param>
		public virtual void Listen(BaseSocket socket, IPAddress address)
		{
			// Connectors that only connect outward keep this default, so any Listen or Accept call
			// on them throws.
			throw new NotSupportedException("Listen() not implemented for this connector");
		}


		/// <summary>
		/// Stub method for listen, subclasses may provide an implementation
		/// </summary>
		/// <param name="socket"></param>
		/// <param name="host"></param>
		public virtual void Listen(BaseSocket socket, string host)
		{
			throw new NotSupportedException("Listen() not implemented for this connector");
		}

		/// <summary>
		/// Stub method for listen, subclasses may provide an implementation
		/// </summary>
		/// <param name="socket"></param>
		public virtual void Listen(BaseSocket socket)
		{
			throw new NotSupportedException("Listen() not implemented for this connector");
		}

		/// <summary>
		/// Stub method for accept, subclasses may provide an implementation
		/// </summary>
		/// <param name="socket"></param>
		public virtual void Accept(BaseSocket socket)
		{
			throw new NotSupportedException("Accept() not implemented for this connector");
		}
	}
}
