/*
 * Speaks the client side of SOCKS version 5 over an already open BaseSocket. Each
 * SendConnectRequest overload first runs HandleAuthentication, which offers the context's
 * authentication methods, accepts the server's choice and runs it. It then sends a CONNECT or BIND
 * request carrying an IPv4, IPv6 or domain-name target. ReadConnectResponse is called after a
 * request to decode the server's reply into the inherited bindAddress and bindPort fields. For
 * BIND it can be called twice, once per server reply.
 */
using System;
using System.Text;

using System.Net;
using System.Net.Sockets;

using EnterpriseDT.Net;
using EnterpriseDT.Util.Debug;
using EnterpriseDT.Util.Socks;
using SocksProtocols;

namespace SocksClient
{
    /// <summary>
    /// SOCKS5 implementation of SocksProtocol; it holds no connection state of its own beyond what
    /// ReadConnectResponse writes into the inherited bind fields.
    /// </summary>
    class Socks5Client : SocksProtocol
    {
        /// <summary>
        /// Supplies the list of authentication methods offered to the server during every
        /// handshake.
        /// </summary>
        private Socks5Context context;

        /// <summary>
        /// Anything sent with a one-byte length must stay below this, so host names and the method
        /// count are limited to 255.
        /// </summary>
        const int MAX_ADDRESS_LENGTH = 256;

        private static readonly Logger LOG =
                                    Logger.GetLogger("Socks5Helper");

        internal Socks5Client(Socks5Context context)
        {
            this.context = context;
        }

        internal override void SendConnectRequest(SocksCommand cmd,
                                            BaseSocket socket,
                                            IPAddress ipaddress,
                                            int port)
        {
            // Holds the address type chosen below: IPv4 gives type 1 with 4 bytes, anything else
            // accepted gives type 4 with 16 bytes.
            bool ipv4request = true;
            // Both sides are turned into strings because AddressFamily and ProtocolFamily are
            // separate enums; only IPv4 and IPv6 addresses get past this check.
            if ((ipaddress.AddressFamily.ToString() !=
                 ProtocolFamily.InterNetwork.ToString())
             && (ipaddress.AddressFamily.ToString() !=
                 ProtocolFamily.InterNetworkV6.ToString()))
            {
                throw new SocksException("Invalid IPAddress type, {0}.",
                                    ipaddress.AddressFamily);
            }
            else if (ipaddress.AddressFamily.ToString() ==
                     ProtocolFamily.InterNetwork.ToString())
            {
                ipv4request = true;
            }
            else
            {
                ipv4request = false;
            }

            // Authentication must finish before the request bytes go out, since the server reads
            // the request only after method negotiation.
            HandleAuthentication(socket);

            byte[] addrBytes = ipaddress.GetAddressBytes();

            LOG.Debug("Building SOCKS request:");
            LOG.Debug("  Version      = 5");
            LOG.Debug("  Command      = " + cmd);
            LOG.Debug("  Address type = " + (ipv4request ? "IPV4" : "IPV6"));
            LOG.Debug("  Address       = " + SocksProtocol.BytesToString(addrBytes));
            LOG.Debug("  Port          = " + port);

            // Sizes the address field from the family so the request matches the type byte written
            // below.
            int addrLen = ipv4request ? 4 : 16;

            // Request layout is version, command, reserved, address type, address, port; an IPv4
            // request is therefore 4 + 4 + 2 = 10 bytes and an IPv6 one 22 bytes.
            byte[] toProxy = new byte[4 + addrLen + 2];
            toProxy[0] = 5;
            toProxy[1] = (byte)cmd;
            toProxy[2] = 0; // reserved
            toProxy[3] = (byte)(ipv4request ? 1 : 4);
            Array.Copy(addrBytes, 0, toProxy, 4, addrLen);
            // The port goes high byte first, then low byte, in the last two slots.
            toProxy[4 + addrLen] = SocksProtocol.HighByte(port);
            toProxy[4 + addrLen + 1] = SocksProtocol.LowByte(port);

            LOG.Debug("Sending request:");
            SocksProtocol.LogBytes(LOG, "  ", toProxy);

            socket.Send(toProxy);

        } // SendConnectRequest

        internal override void SendConnectRequest(SocksCommand cmd,
                                            BaseSocket socket,
                                            string host,
                                            int port)
        {

            // The domain-name length travels in a single byte, so names of 256 characters or more
            // are refused before any network traffic.
            if (host.Length >= MAX_ADDRESS_LENGTH)
            {
                throw new SocksException(
                        "SOCKS5 Address too long - maximum {0} characters.",
                                                    MAX_ADDRESS_LENGTH);
            }

            HandleAuthentication(socket);

            LOG.Debug("Building SOCKS request:");
            LOG.Debug("  Version      = 5");
            LOG.Debug("  Command      = " + cmd);
            LOG.Debug("  Address type = Domain name");
            LOG.Debug("  Address       = " + host);
            LOG.Debug("  Port          = " + port);

            // Domain requests carry an extra length byte, so "example.com" (11 characters) gives 5
            // + 11 + 2 = 18 bytes.
            byte[] toProxy = new byte[5 + host.Length + 2];
            toProxy[0] = 5;
            toProxy[1] = (byte)cmd;
            toProxy[2] = 0; // reserved
            toProxy[3] = (byte) 3; // Domain name type
            toProxy[4] = (byte) host.Length;
            // The copy length comes from the encoded bytes while the length byte and port offsets
            // come from host.Length.
            byte[] hostBytes = SocksProtocol.GetAsciiBytes(host);
            Array.Copy(hostBytes, 0, toProxy, 5, hostBytes.Length);
            toProxy[5 + host.Length] = SocksProtocol.HighByte(port);
            toProxy[5 + host.Length + 1] = SocksProtocol.LowByte(port);

            LOG.Debug("Sending request:");
            SocksProtocol.LogBytes(LOG, "  ", toProxy);
            socket.Send(toProxy);
        } // SendConnectRequest

        /// <summary>
        /// Runs method negotiation: sends the offered method codes, reads the two-byte server
        /// choice and hands the socket to the chosen method's Authenticate. On success the socket
        /// is ready for a request.
        /// </summary>
        private void HandleAuthentication(BaseSocket socket)
        {

            // An empty list leaves nothing to offer, so the socket is closed and the call fails
            // before sending anything.
            if (context.AuthMethods.Count == 0)
            {
                socket.Close();
                throw new SocksException(
                            "No SOCKS5 authentication methods defined.");
            }

            if (context.AuthMethods.Count >= MAX_ADDRESS_LENGTH)
            {
                socket.Close();
                throw new SocksException(
                        "Too many SOCKS5 authentication methods - max {0}.",
                                                        MAX_ADDRESS_LENGTH);
            }

            LOG.Debug("SOCKS 5 Authentication Methods:");

            // Greeting is version 5, the method count, then one code per method in list order; two
            // methods give a 4-byte message.
            byte[] tosend = new byte[2 + context.AuthMethods.Count];
            tosend[0] = 5;
            tosend[1] = (byte)context.AuthMethods.Count;
            int authMethodOffset = 0;
            foreach (Socks5AuthMethod authMethod in context.AuthMethods)
            {
                LOG.Debug(authMethod.ToString());
                tosend[2 + authMethodOffset] = authMethod.GetCode();

                authMethodOffset++;
            }

            LOG.Debug("Sending SOCKS5 handshake request:");
            SocksProtocol.LogBytes(LOG, "  ", tosend);
            socket.Send(tosend);

            // The reply is exactly two bytes: version and the selected method code.
            byte[] fromProxy = new byte[2];
            socket.Receive(fromProxy);

            LOG.Debug("Response SOCKS5 handshake received:");
            SocksProtocol.LogBytes(LOG, "  ", fromProxy);

            // A wrong version byte or the code 0xff, which means none of the offered methods was
            // acceptable, ends the handshake here.
            if (fromProxy[0] != 5 || fromProxy[1] == 0xff)
            {
                throw new SocksException("Version 5 SOCKS rejected.");
            }

            Byte selAuthMethod = fromProxy[1];

            // validate
            if (!context.AuthMethods.ContainsAuthMethod(selAuthMethod))
            {
                socket.Close();
                throw new SocksException(
                    "Error: Invalid authentication method selected by " +
                                                "SOCKS5 server.");
            }

            // do the auth
            LOG.Debug("Selected authentication method = "
                + context.AuthMethods.GetAuthMethod(selAuthMethod));
            // The chosen method carries out any further exchange, such as sending credentials, on
            // the same socket.
            context.AuthMethods.GetAuthMethod(selAuthMethod).Authenticate(
                                                                    socket);

        } // HandleAuthentication

        /// <summary>
        /// Decodes a SOCKS5 reply in three reads: a fixed 4-byte header, an address whose size
        /// depends on the type byte, and a 2-byte port. Results land in bindAddress and bindPort
        /// for callers to fetch afterwards.
        /// </summary>
        internal override void ReadConnectResponse(BaseSocket socket)
        {

            // The header bytes are version, reply code, reserved and address type.
            byte[] fromProxy = new byte[4];
            socket.Receive(fromProxy);

            LOG.Debug("SOCKS5 Response received (1):");
            SocksProtocol.LogBytes(LOG, "  ", fromProxy);

            if (fromProxy[0] != 5)
            {
                throw new SocksException("Version 5 SOCKS rejected.");
            }

            // Any non-zero reply code is turned into a message, the socket is closed and the call
            // fails.
            if (fromProxy[1] != 0)
            {
                string err;

                switch (fromProxy[1])
                {
                    case ((byte)1):
                        err = "General SOCKS server failure";
                        break;
                    case ((byte)2):
                        err = "Connection not allowed by ruleset";
                        break;
                    case ((byte)3):
                        err = "Network unreachable";
                        break;
                    case ((byte)4):
                        err = "Host unreachable";
                        break;
                    case ((byte)5):
                        err = "Connection refused";
                        break;
                    case ((byte)6):
                        err = "TTL expired";
                        break;
                    case ((byte)7):
                        err = "Command not supported";
                        break;
                    case ((byte)8):
                        err = "Address type not supported";
                        break;
                    default:
                        err = "Unknown error";
                        break;
                } // end switch

                socket.Close();
                throw new SocksException(err);
            }

            // The address type decides how many more bytes belong to the address: 1 reads 4, 3
            // reads a length byte then that many, 4 reads 16.
            Byte atyp = fromProxy[3];

            switch (atyp) {
                case (1) :
                    byte[] ipBytes = new byte[4];
                    socket.Receive(ipBytes);
                    LOG.Debug("SOCKS5 Response received (2):");
                    SocksProtocol.LogBytes(LOG, "  ", ipBytes);
                	StringBuilder ipAddr = new StringBuilder();
                    foreach (byte b in ipBytes) {
                        if( ipAddr.Length > 0 ) {
                            ipAddr.Append(".");
                        }
                        ipAddr.Append((int) b);
                    }
                    bindAddress = ipAddr.ToString();
                    break;

                case (3) :
                    byte[] lenByte = new byte[1];
                    socket.Receive(lenByte);
                    LOG.Debug("SOCKS5 Response received (2a):");
                    SocksProtocol.LogBytes(LOG, "  ", lenByte);
                    // The length byte is read first, so a value of 9 leads to reading 9 name
                    // bytes.
                    byte[] domainBytes = new byte[(int) lenByte[0]];
                    socket.Receive(domainBytes);
                    LOG.Debug("SOCKS5 Response received (2b):");
                    SocksProtocol.LogBytes(LOG, "  ", domainBytes);
                    StringBuilder domainName = new StringBuilder();
                    foreach (byte b in domainBytes) {
                        // Each byte becomes one character, which treats the name as single-byte
                        // text.
                        domainName.Append((char) b);
                    }
                    bindAddress = domainName.ToString();
                	break;

                case (4) :
                    byte[] addrBytes = new byte[16];
                    socket.Receive(addrBytes);
                    LOG.Debug("SOCKS5 Response received (2):");
                    SocksProtocol.LogBytes(LOG, "  ", addrBytes);
                    StringBuilder ipv6Addr = new StringBuilder();
                    // Joins eight 16-bit groups in upper-case hex without leading zeros or
                    // compression, so the loopback address becomes "0:0:0:0:0:0:0:1".
                    for (int byteIdx=0; byteIdx<8; byteIdx++) {
                        int i12  = SocksProtocol.ToUnsignedShort( addrBytes[ byteIdx * 2 ], addrBytes[ byteIdx * 2 + 1]);
                        if( byteIdx > 0 ) { ipv6Addr.Append(":"); }
                        ipv6Addr.Append( i12.ToString("X") );
                    }
                    bindAddress = ipv6Addr.ToString();
                    break;

            }

            // An all-zeros reply is stored as null so callers can substitute another address.
            if (bindAddress == AnyAddress)
            {
                bindAddress = null;
            }

            // The port follows the address in every reply and is read last.
            byte[] portBytes = new byte[2];
            socket.Receive(portBytes);

            LOG.Debug("SOCKS5 Response received (3):");
            SocksProtocol.LogBytes(LOG, "  ", portBytes);

        	bindPort = SocksProtocol.ToUnsignedShort(portBytes[0], portBytes[1]);

            LOG.Debug("Binding address is " + bindAddress + " " + bindPort);

        } // ReadConnectResponse
    }
}
