/*
 * Builds SOCKS4 and SOCKS4A requests, sends them over a socket already connected to the SOCKS
 * server, and parses the server's eight-byte reply. Connect either sends an IPv4 address or passes
 * a host name to the server, and funnels both into SendRequest. ReadResponse checks the reply to a
 * sent request and fills the inherited boundAddress and boundPort fields. The user name written
 * into each request comes from the shared Socks4Context.
 */
namespace ProxyTunnels
{
	using System;
	using System.Net;
	using System.Net.Sockets;
	
	using EnterpriseDT.Net;
	using EnterpriseDT.Net.Proxy;
	using EnterpriseDT.Util.Debug;
	using EnterpriseDT.Util.Socks;
	
	/// <summary>
	/// Summary description for Socks4Helper.
	/// </summary>
	internal class Socks4Helper : SocksUtilities
	{
		private static readonly EnterpriseDT.Util.Debug.Logger log = EnterpriseDT.Util.Debug.Logger.GetLogger("Socks4Helper");
		
		private EnterpriseDT.Util.Socks.Socks4Context context;
		
		/// <summary> Constructs a new Socks4Helper for the given
		/// <code>Socks4Context</code>.</summary>
		internal Socks4Helper(EnterpriseDT.Util.Socks.Socks4Context context)
		{
			this.context = context;
		}
		
		/// <summary> Builds a connection request with an address dependent on <code>name</code>
		/// </summary>
		internal override void Connect(EnterpriseDT.Util.Socks.SocksCommand command, EnterpriseDT.Net.BaseSocket socket, string name, int port)
		{
			// When the context's UseClientNameResolution flag is set and name is not an IP
			// literal, the name itself goes to the server as SOCKS4A; otherwise the address is
			// resolved or parsed here.
			if (!context.UseClientNameResolution || IsIPAddress(name))
			{
				if (IsIPAddress(name))
				{
					try
					{
						Connect(command, socket, System.Net.IPAddress.Parse(name), port);
					}
					catch (System.FormatException ex)
					{
						// Parse failures are rethrown as SocksException that names the rejected
						// input.
						throw new EnterpriseDT.Util.Socks.SocksException(ex, "Address is invalid, {0}.", new object[]{name});
					}
				}
				else
				{
					Connect(command, socket, AddressUtilities.Resolve(name), port);
					return ;
				}
			} else
			{
				log.Debug("Using SOCKS4A to send address to server - " + name + ".");
				SendRequest(command, socket, ToBytes(name), port, true);
			}
		}
		
		/// <summary> Builds a connection request with an address dependent on <code>inetaddr</code></summary>
		internal override void Connect(EnterpriseDT.Util.Socks.SocksCommand command, EnterpriseDT.Net.BaseSocket socket, System.Net.IPAddress address, int port)
		{
			// Only IPv4 addresses fit the four address bytes of a SOCKS4 request, so any other
			// family raises SocksException.
			if (((object) address.AddressFamily).ToString() != ((object) System.Net.Sockets.ProtocolFamily.InterNetwork).ToString())
			{
				throw new EnterpriseDT.Util.Socks.SocksException("SOCKS4 can only be used with IPv4 addresses.");
			}
			byte[] addressBytes = address.GetAddressBytes();
			SendRequest(command, socket, addressBytes, port, false);
		}
		
		/// <summary> Builds and sends a SOCKS4 connection request.</summary>
		private void SendRequest(EnterpriseDT.Util.Socks.SocksCommand command, EnterpriseDT.Net.BaseSocket socket, byte[] address, int port, bool useSocks4A)
		{
			
			// Ports outside the accepted range are rejected before any bytes are built or sent.
			if (port < 0 || port >= 131072)
			{
				throw new EnterpriseDT.Util.Socks.SocksException("Invalid port number {0}.", new object[]{port});
			}
			
			log.Debug("Building SOCKS4 request:");
			log.Debug("  Version  = 4" + (useSocks4A?"A":""));
			log.Debug("  Command  = " + command);
			log.Debug("  Address  = " + FormatAddress(address));
			log.Debug("  Port     = " + port);
			log.Debug("  Username = " + context.UserName);
			
			// The layout is version, command, two port bytes, four address bytes, user name and a
			// zero byte; SOCKS4A then adds the host name and another zero. Example: user "bob" and
			// host "ftp.x" give addressOffset 8+3+1=12 and length 12+5+1=18.
			int addressOffset = 8 + context.UserName.Length + 1;
			int length = addressOffset + (useSocks4A?(address.Length + 1):0);
			byte[] request = new byte[length];
			
			request[0] = 4;
			request[1] = (byte) command;
			request[2] = HighByte(port);
			request[3] = LowByte(port);
			
			if (useSocks4A)
			{
				request[4] = request[5] = request[6] = 0;
				request[7] = 1;
			}
			else
			{
				Array.Copy(address, 0, request, 4, 4);
			}
			
			Array.Copy(ToBytes(context.UserName), 0, request, 8, context.UserName.Length);
			request[8 + context.UserName.Length] = 0;
			
			if (useSocks4A)
			{
				Array.Copy(address, 0, request, addressOffset, address.Length);
				request[addressOffset + address.Length] = 0;
			}
			
			log.Debug("Sending SOCKS4 request:");
			DumpBytes(log, "  ", request);
			
			// The whole request goes out in one Send; the reply is read separately by
			// ReadResponse.
			socket.Send(request);
			
		}
		
		internal override void ReadResponse(EnterpriseDT.Net.BaseSocket socket)
		{
			
			// The reply is a fixed eight bytes: a zero byte, a status code, two port bytes and
			// four IPv4 address bytes.
			byte[] reply = new byte[8];
			
			socket.Receive(reply);
			
			log.Debug("SOCKS4 Response received:");
			DumpBytes(log, "  ", reply);
			
			// A non-zero first byte is treated as a malformed reply; the socket is closed before
			// throwing.
			if (reply[0] != 0)
			{
				socket.Close();
				throw new EnterpriseDT.Util.Socks.SocksException("Invalid SOCKS4 server response: byte 0 = {0}", new object[]{reply[0]});
			}
			
			// Each outcome is matched by two status codes; every non-success branch closes the
			// socket and throws.
			switch (reply[1])
			{
				case 0x5b: 
					
				case 0x91: 
					socket.Close();
					throw new EnterpriseDT.Util.Socks.SocksException("Socks request rejected or failed.");
				
				case 0x5c: 
					
				case 0x92: 
					socket.Close();
					throw new EnterpriseDT.Util.Socks.SocksException("Socks request rejected because SOCKS server cannot connect to identd on the client.");
				
				case 0x5d: 
					
				case 0x93: 
					socket.Close();
					throw new EnterpriseDT.Util.Socks.SocksException("Socks request rejected because the client program and identd report different user-ids.");
				
				default: 
					socket.Close();
					throw new EnterpriseDT.Util.Socks.SocksException("Invalid SOCKS4 server response: byte 1 = {0}", new object[]{reply[1]});
				
				case 0x5a: 
					
				case 0x90: 

					/* Request has been granted, setup fields */
					boundAddress = ReadAddress(reply, 4);
					// An all-zero bound address is stored as null, so the log below reports it as
					// unknown.
					if (boundAddress == zeroAddress)
						boundAddress = null;
					// The bound port comes from reply bytes 2 and 3.
					boundPort = ToPort(reply[2], reply[3]);
					if (log.DebugEnabled)
					{
						log.Debug("Binding address is " + 
							((boundAddress != null)? boundAddress + " " + boundPort : "unknown"));
					}
					break;
				
			}
		}
	}
}
