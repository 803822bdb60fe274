/*
 * Speaks the SOCKS5 client protocol over an already-connected socket. Each request first runs
 * Negotiate, which offers the context's auth methods, checks the proxy's choice and runs that
 * method's authentication. The request then sends the command with an IPv4, IPv6 or domain-name
 * destination. ReadResponse parses the matching reply and stores the bound address and port in the
 * base-class fields that the connector reads afterwards.
 */
using System;
using EnterpriseDT.Util.Socks;
using EnterpriseDT.Util.Debug;
using EnterpriseDT.Net;
using System.Net;
using System.Net.Sockets;
namespace Socks5Protocol
{
    internal class Socks5RequestBuilder : SocksCommon.SocksProtocolBase
    {
        

        private static readonly Logger log = Logger.GetLogger("Socks5Helper");
        private Socks5Context context;

        internal  Socks5RequestBuilder(Socks5Context context)
        {
            this.context = context;
        }

        internal override void SendRequest(SocksCommand command, BaseSocket socket, IPAddress address, int port)
        {		
            bool flag = true;
            // Families are compared by enum name, which is the same for AddressFamily and
            // ProtocolFamily; IPv4 keeps flag true, IPv6 sets it false, and any other family is
            // rejected before anything is sent.
            if (address.AddressFamily.ToString() != ProtocolFamily.InterNetwork.ToString())
            {
                if (address.AddressFamily.ToString() != ProtocolFamily.InterNetworkV6.ToString())
                {
                    throw new SocksException( "Invalid IPAddress type, {0}.",address.AddressFamily );
                }
                flag = false;
            }
            // Negotiation runs before every request, so each call repeats the handshake on the
            // socket.
            this.Negotiate(socket);
            byte[] ipAddrBytes = address.GetAddressBytes();			
            log.Debug("Building SOCKS request:");
            log.Debug("  Version      = 5");
            log.Debug("  Command      = " + command.ToString());
            log.Debug("  Address type = " + (flag ? "IPV4" : "IPV6" ));
            log.Debug("  Address       = " + SocksCommon.SocksProtocolBase.FormatIPv4(ipAddrBytes));
            log.Debug("  Port          = " + port.ToString());

            // Request layout: version 5, command, reserved 0, address type (1 for IPv4, 4 for
            // IPv6), the raw address, then the port high byte first. That makes 4 + 4 + 2 = 10
            // bytes for IPv4 and 22 bytes for IPv6.
            int ipAddrSize = flag ? 4 : 16;
            byte[] buf = new byte[4 + ipAddrSize + 2];
            buf[0] = 5;
            buf[1] = (byte)command;
            buf[2] = 0;
            buf[3] = (byte)(flag ? 1 : 4);
            Array.Copy(ipAddrBytes, 0, buf, 4, ipAddrSize);
            // Port 8080 (0x1F90) is written as 0x1F then 0x90.
            buf[4 + ipAddrSize] = SocksCommon.SocksProtocolBase.HighByte(port);
            buf[4 + ipAddrSize + 1] = SocksCommon.SocksProtocolBase.LowByte(port);

            log.Debug("Sending request:");
            SocksCommon.SocksProtocolBase.LogBytes( log, "  ", buf );

            socket.Send( buf );
        }

        internal override void SendRequest(SocksCommand command, BaseSocket socket, string address, int port)
        {
            // The length must fit in the single length byte at buf[4], so 255 characters is the
            // maximum.
            if ( address.Length >= 256 )
            {
                throw new SocksException( "SOCKS5 Address too long - maximum {0} characters.", 256 );
            }
            this.Negotiate(socket);
            log.Debug("Building SOCKS request:");
            log.Debug("  Version      = 5");
            log.Debug("  Command      = " + command.ToString());
            log.Debug("  Address type = Domain name");
            log.Debug("  Address       = " + address);
            log.Debug("  Port          = " + port.ToString());

            // Type 3 carries a length byte and then the name, so a 10-character host gives 5 + 10
            // + 2 = 17 bytes.
            byte[] buf = new byte[5 + address.Length + 2];
            buf[0] = 5;
            buf[1] = (byte)command;
            buf[2] = 0;
            buf[3] = 3;
            buf[4] = (byte)address.Length;
            // Produces one byte per character, so the copied length matches the address.Length
            // used to size the buffer.
            byte[] stringBytes = SocksCommon.SocksProtocolBase.GetAsciiBytes(address);
            Array.Copy( stringBytes, 0, buf, 5, stringBytes.Length );
            buf[5 + address.Length] = SocksCommon.SocksProtocolBase.HighByte(port);
            buf[5 + address.Length + 1] = SocksCommon.SocksProtocolBase.LowByte(port);

            log.Debug("Sending request:");
            SocksCommon.SocksProtocolBase.LogBytes(log, "  ", buf);

            socket.Send( buf );
        }

        /// <summary>
        /// Sends a greeting of version 5, the method count and one code per configured method, then
        /// reads the two-byte choice and runs the chosen method's Authenticate on the same socket.
        /// With two methods the greeting is 4 bytes. The count must be between 1 and 255 because it
        /// is sent in one byte.
        /// </summary>
        private void Negotiate( BaseSocket socket )
        {
            if (context.AuthMethods.Count == 0)
            {
                // ERR - we defined no auth methods!!!
                socket.Close();
                throw new SocksException("No SOCKS5 authentication methods defined.");
            }

            if (context.AuthMethods.Count >= 256)
            {
                // TOO MANY AUTH METHODS
                socket.Close();
                throw new SocksException("Too many SOCKS5 authentication methods - max {0}.", 256);
            }

            log.Debug("SOCKS 5 Authentication Methods:");
            byte[] buf = new byte[2 + context.AuthMethods.Count];
            buf[0] = 5;
            buf[1] = (byte)(context.AuthMethods.Count);
            int j = 0;
            foreach (Socks5AuthMethod method in context.AuthMethods)
            {
                log.Debug(method.ToString());
                buf[2 + j] = method.Code;
                j++;
            }

            log.Debug("Sending SOCKS5 handshake request:");
            SocksCommon.SocksProtocolBase.LogBytes(log, "  ", buf);

            socket.Send( buf );

            byte[] buf2 = new byte[2];
            // The reply holds the version and then the selected method code; 0xFF means the proxy
            // accepted none of the offered methods.
            socket.Receive(buf2);

            log.Debug("Response SOCKS5 handshake received:");
            SocksCommon.SocksProtocolBase.LogBytes( log, "  ", buf2);

            if (buf2[0] != 5 || buf2[1] == 0xff)
            {
                throw new SocksException("Version 5 SOCKS rejected.");
            }

            byte b = buf2[1];
            // The proxy may only pick a code that was offered; any other code closes the socket.
            if (!context.AuthMethods.ContainsCode(b))
            {
                socket.Close();
                throw new SocksException("Error: Invalid authentication method selected by SOCKS5 server.");
            }

            Socks5AuthMethod method2 = context.AuthMethods.GetByCode(b);
            log.Debug("Selected authentication method = " + method2?.ToString() );
            // authenticate
            method2.Authenticate(socket);
        }

        /// <summary>
        /// Reads the fixed 4-byte header (version, reply code, reserved, address type), then the
        /// address in the form the type byte names, then the 2-byte port. A nonzero reply code
        /// closes the socket and throws, with a specific message for codes 1 to 8.
        /// </summary>
        internal override void ReadResponse( BaseSocket socket )
        {
            byte[] buf = new byte[4];

            socket.Receive( buf );
            log.Debug("SOCKS5 Response received (1):");
            SocksCommon.SocksProtocolBase.LogBytes( log, "  ", buf );

            if ( buf[0] != 5 ) 
            {
                throw new SocksException( "Version 5 SOCKS rejected." );
            }

            if ( buf[1] != 0 )
            {
                string msg = null;
                switch ( buf[1] )
                {
                    case 1:
                        msg = "General SOCKS server failure";
                        break;
                    case 2:
                        msg = "Connection not allowed by ruleset";
                        break;
                    case 3:
                        msg = "Network unreachable";
                        break;
                    case 4:
                        msg = "Host unreachable";
                        break;                                
                    case 5:
                        msg = "Connection refused";
                        break;
                    case 6:
                        msg = "TTL expired";
                        break;                                
                    case 7:
                        msg = "Command not supported";
                        break;
                    case 8:
                        msg = "Address type not supported";
                        break;
                    default:
                        msg = "Unknown error";
                        break;
                }
                socket.Close();
                throw new SocksException( msg );
            }

            // Type 1 is 4 bytes shown dotted, type 3 is a length byte followed by that many
            // characters, and type 4 is 16 bytes shown as eight hex groups. Any other type reads
            // no address bytes and leaves boundAddress unchanged.
            switch (buf[3])
            {
                case 1:
                    byte[] buf2 = new byte[4];
                    socket.Receive( buf2 );
                    log.Debug("SOCKS5 Response received (2):");
                    SocksCommon.SocksProtocolBase.LogBytes( log, "  ", buf2 );
                    var sb1 = new System.Text.StringBuilder();
                    foreach (byte b in buf2)
                    {
                        if (sb1.Length > 0)
                        {
                            sb1.Append(".");
                        }
                        sb1.Append((int)b);
                    }
                    boundAddress = sb1.ToString();
                    break;

                case 3:
                    byte[] buf3a = new byte[1];
                    socket.Receive(buf3a);
                    log.Debug("SOCKS5 Response received (2a):");
                    SocksCommon.SocksProtocolBase.LogBytes(log, "  ", buf3a);
                    byte[] buf3b = new byte[buf3a[0]];
                    socket.Receive(buf3b);
                    log.Debug("SOCKS5 Response received (2b):");
                    SocksCommon.SocksProtocolBase.LogBytes(log, "  ", buf3b);
                    var sb3 = new System.Text.StringBuilder();
                    foreach (byte b in buf3b)
                    {
                        // Each byte maps directly to the char with the same code.
                        sb3.Append((char)b);
                    }
                    boundAddress = sb3.ToString();
                    break;

                case 4:
                    byte[] buf4 = new byte[16];
                    socket.Receive(buf4);
                    log.Debug("SOCKS5 Response received (2):");
                    SocksCommon.SocksProtocolBase.LogBytes(log, "  ", buf4);
                    var sb = new System.Text.StringBuilder();
                    for (int i = 0; i < 8; ++i)
                    {
                        // Each pair of bytes forms one 16-bit group printed in hex without leading
                        // zeros, so 0x00 0x0A becomes "A".
                        int port = SocksCommon.SocksProtocolBase.MakeWord(buf4[i * 2], buf4[i * 2 + 1]);
                        if (i > 0)
                        {
                            sb.Append(":");
                        }                                
                        sb.Append(port.ToString("X"));
                    }
                    boundAddress = sb.ToString();
                    break;

            }

            // An all-zero IPv4 address is stored as null so that the connector substitutes the
            // public proxy address.
            if (boundAddress == "0.0.0.0")
            {
                boundAddress = null;
            }
            								
            byte[] buf5 = new byte[2];
            socket.Receive(buf5);
            log.Debug("SOCKS5 Response received (3):");
            SocksCommon.SocksProtocolBase.LogBytes( log, "  ", buf5 );
            // The port is read high byte first, so 0x1F 0x90 gives 8080.
            boundPort = SocksCommon.SocksProtocolBase.MakeWord(buf5[0], buf5[1]);

            log.Debug( "Binding address is " + boundAddress + " " + boundPort.ToString() );
        }
    }
}
