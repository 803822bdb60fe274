/*
 * Abstract base for an SSH connection that holds the shared state: transport, listener, crypto,
 * packetizer, a private copy of the parameters and a table of open channels. Subclasses do the
 * protocol work through the abstract methods. The static Connect checks the credentials, builds an
 * Ssh2Connection, wraps the socket in a started SocketTransport, and hands everything to
 * Establish. Establish sends the client identification line, waits for the server's reply, records
 * the server version, runs the connection's Connect, and records the authenticated user. Channels
 * are registered with increasing ids, and removing the last one disconnects when AutoDisconnect is
 * set.
 */
using System;

using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Util.Debug;


namespace SshConnections
{
	/// <summary>
	/// Summary description for SSHConnection.
	/// </summary>
	internal abstract class SSHConnection
	{
		static Logger logger = Logger.GetLogger("SSHConnection");

		/// <summary>
		/// Not set by the constructor, so IsAlive throws NullReferenceException if it is called
		/// before a transport is assigned and IsClosing is false.
		/// </summary>
		internal SshTransports.SshTransport Transport;
		internal SshConnectionListeners.ConnectionListener Listener;
		protected byte[] SessionId;
		internal SshConnectionCrypto.zsvi2c7Cjv1afuLq7sj Crypto;
		internal SshPacketizers.SshPacketizer Packetizer;
		protected SshConnectionParameters.ConnectionParams Parameters;
		protected bool IsClosing;
		protected bool AutoDisconnect;
		protected string AuthenticatedUser;
		protected AuthenticationResult AuthenticationState;
		/// <summary>
		/// Holds ChannelEntry objects, and slots may be null; the position of an entry in the list
		/// is not its Id.
		/// </summary>
		protected System.Collections.ArrayList Channels;
		/// <summary>
		/// Starts at 0 and only grows, so channel ids are never reused, even when a list slot is.
		/// </summary>
		protected int NextChannelId;

		internal abstract SshTransportFactories.TransportFactory GetTransportFactory();

		internal abstract SshReaderFactories.ReaderFactory GetReaderFactory();

		internal abstract AuthenticationResult Connect(SshTransports.SshTransport target);

		internal abstract void Disconnect(string msg);

		internal abstract SshChannelTypes.SshChannel OpenChannel(SshChannelRequests.ChannelRequest request);

		internal abstract SshShellChannels.ShellChannel OpenShell(SshChannelRequests.ChannelRequest request);

		internal abstract SshCommandChannels.CommandChannel OpenCommand(SshChannelRequests.ChannelRequest request, string command);

		internal abstract SshSubsystemChannels.SubsystemChannel OpenSubsystem(SshChannelRequests.ChannelRequest request, string subsystem);

		internal abstract SshChannelTypes.SshChannel RequestPortForward(SshChannelRequests.ChannelRequest request,
			string remoteHost, int remotePort, string originatorHost, int originatorPort);

		internal abstract void RequestTunnel(string host, int port);

		internal abstract void RequestLocalForward(string host, int port);

		internal abstract void Close();

		internal abstract void SendMessage(string message);

		/// <summary>
		/// Channel registration and removal lock on this instance itself, not on SyncRoot.
		/// </summary>
		protected object SyncRoot = new object();

		protected SSHConnection(SshConnectionParameters.ConnectionParams Parameters, SshConnectionListeners.ConnectionListener Listener)
		{
			// Cloned, so later changes to the caller's object do not reach this connection, and
			// the Timeout setter changes only this copy.
			this.Parameters = (SshConnectionParameters.ConnectionParams)Parameters.Clone();
			this.Listener = Listener;
			// Sets only the starting capacity of the list, not a limit on how many channels it can
			// hold.
			Channels = new System.Collections.ArrayList(16);
			// Defaults to true, so removing the last channel disconnects unless a caller turns it
			// off.
			AutoDisconnect = true;
		}
		
		internal bool IsAlive() {
			// A closing connection reports itself dead without asking the transport.
			if(this.IsClosing)
				return false;
			return Transport.IsConnected();
		}

		internal string GetAuthenticatedUser() {
			return this.AuthenticatedUser;
		}

		internal void SetAuthenticatedUser(string authenticatedUser) {
			this.AuthenticatedUser = authenticatedUser;
		}

		internal int Timeout
		{
			get
			{
				return Parameters.Timeout;
			}
			set
			{
				Parameters.Timeout = value;
			}
		}

		internal SshConnectionParameters.ConnectionParams GetConnectionParams() {
			return this.Parameters;
		}

		internal AuthenticationResult GetAuthResult() {
			return this.AuthenticationState;
		}

		internal SshConnectionListeners.ConnectionListener GetListener() {
			return this.Listener;
		}

		internal bool GetIsClosing() {
			return this.IsClosing;
		}

		internal bool GetAutoDisconnect() {
			return this.AutoDisconnect;
		}

		internal void SetAutoDisconnect(bool a) {
			this.AutoDisconnect = a;
		}

		/// <summary>
		/// Searches by Id in a linear scan and returns null when no entry matches, so
		/// SetChannelHandler throws NullReferenceException for an unknown id.
		/// </summary>
		protected ChannelEntry GetChannelInformation(int localNum) {
			for(int i= 0; i<Channels.Count; i++) {
				ChannelEntry ci = ((ChannelEntry)Channels[i]);
				if(ci.Id == localNum) return ci;
			}
			return null;
		}

		protected ChannelEntry RegisterNewChannel(SshChannelHandlers.ChannelHandler client, SshChannelRequests.ChannelRequest request) {
			// Holding the lock makes the id increment and the slot choice atomic with respect to
			// RemoveChannel.
			lock(this) {
				ChannelEntry ci = new ChannelEntry();
				ci.Handler = client;
				ci.Request = request;
				// Post-increment: the first channel gets 0, and after three registrations the next
				// one gets 3, whatever has been removed in between.
				ci.Id = NextChannelId++;
				for(int i=0; i<Channels.Count; i++) {
					if(Channels[i] == null) {
						Channels[i] = ci;
						return ci;
					}
				}
				Channels.Add(ci);
				return ci;
			}
		}
	    
		internal void SetChannelHandler(int localNum, SshChannelHandlers.ChannelHandler client) {
			GetChannelInformation(localNum).Handler = client;
		}
	    
		internal void RemoveChannel(int localNum) {
			lock(this) {
				foreach(ChannelEntry ci in Channels) {
					if(ci.Id == localNum) {
						// Remove shifts the later entries down, and the break right after it is
						// needed because the ArrayList enumerator throws InvalidOperationException
						// if iteration goes on after the list has changed.
						Channels.Remove(ci);
						break;
					}
				}
	    
				// Runs even when no entry matched the id. For example, with two channels open,
				// removing one leaves a count of 1 and nothing happens; removing the second gives
				// 0 and calls Disconnect while still holding the lock.
				if(GetActiveChannelCount() == 0 && AutoDisconnect)
					Disconnect("");
			}
		}

		internal virtual int GetActiveChannelCount()
		{
			int total = 0;
			for(int i=0; i<Channels.Count; i++) {
				if(Channels[i] != null) total++;
			}

			return total;
		}

		/// <summary>
		/// Establish an outbound SSH connection on an existing Socket
		/// </summary>
		/// <param name="Parameters">Parameters for the connection</param>
		/// <param name="Listener">listener for the connection</param>
		/// <param name="underlying_socket">Socket to use for the connection</param>
		/// <param name="logTag">Tag to identify the logged connection</param>
		/// <returns>The established connection</returns>
		internal static SSHConnection Connect(SshConnectionParameters.ConnectionParams Parameters,
			SshConnectionListeners.ConnectionListener Listener, System.Net.Sockets.Socket underlying_socket,
			ILogTag logTag)
		{
			// Both checks run before any network work, and a password is required only for the
			// Password authentication type.
			if(Parameters.UserName == null)
				throw new System.InvalidOperationException("UserName property is not set");

			if(Parameters.Password == null &&
				Parameters.GetAuthenticationType() == EnterpriseDT.Net.Ssh.AuthenticationType.Password)
				throw new System.InvalidOperationException("Password property is not set");

			logger.Debug("Beginning protocol negotiation");
			Ssh2Connections.Ssh2Connection conn = new Ssh2Connections.Ssh2Connection(Parameters, Listener,
				SshVersioning.SshClientVersion.aLJ9jqRJkl());

			// The transport takes the new connection's reader factory and timeout. It is started
			// before Establish, which waits for the server's identification right after sending
			// its own.
			SocketTransports.SocketTransport tp = new SocketTransports.SocketTransport(underlying_socket, conn.GetReaderFactory(),
				conn.Timeout, logTag);
			tp.Start();
		
			return Establish(conn, Parameters, Listener, tp); 
		}

		private static SSHConnection Establish(Ssh2Connections.Ssh2Connection conn, SshConnectionParameters.ConnectionParams Parameters,
			SshConnectionListeners.ConnectionListener Listener, SshTransports.SshTransport transport) 
		{
			// The client's identification is sent before waiting for the server's.
			SendIdentificationString(transport, Parameters);

			// receive server's identification string
			if(!conn.SSH2PacketBuilder.lxpU0PnR38().WaitForCompletion(Parameters.Timeout)) {
				// The wait is bounded by Parameters.Timeout; running out logs the error and throws
				// SSHException.
				string errorMsg = "Protocol negotiation timeout";
				logger.Error(errorMsg);
				throw new SSHException(errorMsg);
			}

			// A nonzero status means the negotiation failed; the stored exception is rethrown if
			// there is one, and otherwise its error message is wrapped in an SSHException.
			if(conn.SSH2PacketBuilder.lxpU0PnR38().GetStatus() != 0) {
				if(conn.SSH2PacketBuilder.lxpU0PnR38().GetException() != null)
					throw conn.SSH2PacketBuilder.lxpU0PnR38().GetException();
				throw new SSHException(conn.SSH2PacketBuilder.lxpU0PnR38().GetErrorMessage()); 
			}

			string ServerVersion = conn.SSH2PacketBuilder.lxpU0PnR38().GetServerVersion(); 
			conn.SetServerVersion(ServerVersion);
			logger.Debug("Server version=" + ServerVersion);

			// Only Failure counts as an error here, and the transport is closed before throwing so
			// the socket is not left open.
			if(conn.Connect(transport) == AuthenticationResult.Failure) {
				transport.Close();
				throw new SSHAuthenticationException("Authentication failure");
			}

			conn.SetAuthenticatedUser(conn.SSH2PacketBuilder.lxpU0PnR38().x209voMu9f());
			return conn;
		}

		/// <summary>
		/// send client version string
		/// </summary>
		private static void SendIdentificationString(SshTransports.SshTransport input, SshConnectionParameters.ConnectionParams Parameters) {
			String LocalVersion = SshVersioning.SshClientVersion.aLJ9jqRJkl();
			logger.Debug("Sending client version=" + LocalVersion); 
			// The identification line must end with CR LF, as the SSH protocol requires, and is
			// sent as ASCII bytes.
			LocalVersion = LocalVersion + "\r\n";
			byte[] ident_data = System.Text.Encoding.ASCII.GetBytes(LocalVersion);
			input.Write(ident_data, 0, ident_data.Length);		
		}

		/// <summary>
		/// One channel table row: Id is the local channel number that GetChannelInformation and
		/// RemoveChannel look up.
		/// </summary>
		protected class ChannelEntry
		{
			internal int Id;
			internal SshChannelRequests.ChannelRequest Request;
			internal SshChannelHandlers.ChannelHandler Handler;
		}
	}
}
