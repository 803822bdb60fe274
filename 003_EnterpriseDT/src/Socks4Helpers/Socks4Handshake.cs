/*
 * Builds a SOCKS4 or SOCKS4A request, sends it over a BaseSocket, and parses the server's 8-byte
 * reply. The host-string overload either sends the host name to the proxy as SOCKS4A or turns the
 * host into an IPv4 address first. It sends the name when the context asks for client name
 * resolution and the host is not a dotted IPv4 literal. Both routes end in SendRequest, which
 * takes the user name from the shared Socks4Context. ReadResponse records the bound address and
 * port on success, and closes the socket before throwing on any other reply.
 */
using System;
using System.Net;
using System.Net.Sockets;
using EnterpriseDT.Net;
using EnterpriseDT.Util.Debug;
using EnterpriseDT.Util.Socks;

namespace Socks4Helpers {
    internal class Socks4Handshake : SocksCommon.SocksProtocolBase {
        internal Socks4Handshake(Socks4Context context) {
            this.context = context;
        }
        internal override void BHHb0BENSI6(SocksCommand command, BaseSocket socket, System.String host, int port) {
            // The host name goes to the proxy only when the context allows it and the host is not
            // already an IPv4 literal.
            if (context.UseClientNameResolution && !IsIPv4Literal(host)) {
                log.Debug("Using SOCKS4A to send address to server - " + host + ".");
                SendRequest(command, socket, GetAsciiBytes(host), port, true);
            } else {
                if (IsIPv4Literal(host)) {
                    try {
                        // Literal parsing errors are rethrown as SocksException, with the host in
                        // the message.
                        BHHb0BENSI6(command, socket, IPAddress.Parse(host), port);
                    } catch (System.FormatException e) {
                        throw new SocksException(e, "Address is invalid, {0}.", host);
                    }
                } else {
                    // Without SOCKS4A, a name is resolved here and sent as a plain SOCKS4 address.
                    BHHb0BENSI6(command, socket, HostResolution.HostResolver.dN9w1u7yFe(host), port);
                }
            }
        }
        internal override void BHHb0BENSI6(SocksCommand command, BaseSocket socket, IPAddress address, int port) {
            // The enum names are compared; only "InterNetwork" (IPv4) passes, while an IPv6
            // address reports "InterNetworkV6" and is rejected.
            if (address.AddressFamily.ToString() != ProtocolFamily.InterNetwork.ToString()) {
                throw new SocksException("SOCKS4 can only be used with IPv4 addresses.");
            }
            byte[] addressBytes = address.GetAddressBytes();
            SendRequest(command, socket, addressBytes, port, false);
        }
        private void SendRequest(SocksCommand command, BaseSocket socket, byte[] address, int port, bool useSocks4A) {
            // Ports outside 0..131071 are rejected before any bytes are built.
            if (port < 0 || port >= 131072) {
                throw new SocksException("Invalid port number {0}.", port);
            }
            // A null user name is written back to the shared context as empty, so later requests
            // see an empty string too.
            if (context.UserName == null) {
                context.UserName = string.Empty;
            }
            log.Debug("Building SOCKS4 request:");
            log.Debug("  Version  = 4" + (useSocks4A ? "A" : ""));
            log.Debug("  Command  = " + command.ToString());
            log.Debug("  Address  = " + FormatIPv4(address));
            log.Debug("  Port     = " + port.ToString());
            log.Debug("  Username = " + context.UserName);
            // The layout is version, command, two port bytes, four address bytes, the user id and
            // a zero. For user "bob", headerLength is 12, and SOCKS4A with an 11-byte host adds 12
            // more bytes, for 24.
            int headerLength = 8 + context.UserName.Length + 1;
            byte[] request = new byte[headerLength + (useSocks4A ? address.Length + 1 : 0)];
            request[0] = 4;
            request[1] = (byte) command;
            request[2] = HighByte(port);
            request[3] = LowByte(port);
            if (useSocks4A) {
                request[4] = 0;
                request[5] = 0;
                request[6] = 0;
                request[7] = 1;
            } else {
                Array.Copy(address, 0, request, 4, 4);
            }
            Array.Copy(GetAsciiBytes(context.UserName), 0, request, 8, context.UserName.Length);
            request[8 + context.UserName.Length] = 0;
            if (useSocks4A) {
                // In SOCKS4A the host bytes follow the user id's terminator and get their own zero
                // terminator.
                Array.Copy(address, 0, request, headerLength, address.Length);
                request[headerLength + address.Length] = 0;
            }
            log.Debug("Sending SOCKS4 request:");
            LogBytes(log, "  ", request);
            socket.Send(request);
        }
        internal override void ReadResponse(BaseSocket socket) {
            byte[] response = new byte[8];
            socket.Receive(response);
            log.Debug("SOCKS4 Response received:");
            LogBytes(log, "  ", response);
            // The reply's first byte must be 0; anything else closes the socket and fails.
            switch ((int)response[0]) {
                case 0:
                    break;
                default:
                    socket.Close();
                    throw new SocksException("Invalid SOCKS4 server response: byte 0 = {0}", response[0]);
            }
            switch ((int)response[1]) {
                case 90:
                case 144:
                    // Codes 90 and 144 are both success; the bound address comes from bytes 4 to
                    // 7.
                    pdP2uShgev = FormatIPv4At(response, 4);
                    if (pdP2uShgev == "0.0.0.0") {
                        pdP2uShgev = null;
                    }
                    // The bound port is built from reply bytes 2 and 3.
                    boundPort = MakeWord(response[2], response[3]);
                    if (log.DebugEnabled) {
                        log.Debug("Binding address is " + ((pdP2uShgev != null) ? pdP2uShgev + " " + boundPort.ToString() : "unknown"));
                    }
                    break;
                case 91:
                case 145:
                    // Each failure code closes the socket before throwing, so the connection is
                    // not left open after a failed handshake.
                    socket.Close();
                    throw new SocksException("Socks request rejected or failed.");
                case 92:
                case 146:
                    socket.Close();
                    throw new SocksException("Socks request rejected because SOCKS server cannot connect to identd on the client.");
                case 93:
                case 147:
                    socket.Close();
                    throw new SocksException("Socks request rejected because the client program and identd report different user-ids.");
                default:
                    socket.Close();
                    throw new SocksException("Invalid SOCKS4 server response: byte 1 = {0}", response[1]);
            }
        }
        private static readonly Logger log = Logger.GetLogger("Socks4Helper");
        
        private EnterpriseDT.Util.Socks.Socks4Context context;
    }
}
