/*
 * Drives the client side of a SOCKS version 5 exchange over a BaseSocket. Each SendConnectRequest
 * overload first validates its target, then calls PerformHandshake so the server can pick one of
 * the context's authentication methods, and only then sends the request frame with command,
 * address and port. ReadBindResponse parses the server's reply: a non-zero reply code closes the
 * socket and throws with a readable message, otherwise the returned address goes into o5CtV45k1o
 * and the two trailing bytes into rc.
 */
namespace Socks5Protocol {
    using ah;
    using EnterpriseDT.Net;
    using EnterpriseDT.Util.Debug;
    using EnterpriseDT.Util.Socks;
    using System;
    using System.Net;
    using System.Text;

    internal class Socks5Connector : SocksUtil {
        private const int MaxLength = 0x100;
        private static readonly Logger log;
        /// <summary>
        /// Source of the authentication method list; set once in the constructor and read by every
        /// handshake.
        /// </summary>
        private Socks5Context context;

        internal Socks5Connector(Socks5Context socksContext) {
            this.context = socksContext;
        }

        /// <summary>
        /// Sends a request to a literal IP address. The frame is 10 bytes for IPv4 (4 header, 4
        /// address, 2 port) and 22 bytes for IPv6 (4 header, 16 address, 2 port).
        /// </summary>
        internal override void SendConnectRequest(SocksCommand cmd, BaseSocket sock, IPAddress ip, int port) {
            bool isIPv4 = true;
            // Families are compared by their enum names. Only InterNetwork and InterNetworkV6
            // pass, and any other family throws before a single byte is sent.
            if (ip.AddressFamily.ToString() != System.Net.Sockets.ProtocolFamily.InterNetwork.ToString()) {
                if (ip.AddressFamily.ToString() != System.Net.Sockets.ProtocolFamily.InterNetworkV6.ToString()) {
                    string message = "Invalid IPAddress type, {0}.";
                    String[] messageArgs = new String[] { ip.AddressFamily.ToString() };
                    throw new SocksException(message, messageArgs);
                }
                isIPv4 = false;
            }
            // Method negotiation must be finished before the request frame is sent, because both
            // travel on the same socket in this order.
            this.PerformHandshake(sock);
            Byte[] addressBytes = ip.GetAddressBytes();
            log.Debug("Building SOCKS request:");
            log.Debug("  Version      = 5");
            log.Debug("  Command      = " + cmd);
            log.Debug("  Address type = " + (isIPv4 ? "IPV4" : "IPV6"));
            log.Debug("  Address       = " + SocksUtil.uh5tvoCj4o(addressBytes));
            log.Debug("  Port          = " + port);
            int addressLength = isIPv4 ? 4 : 16;
            Byte[] request = new Byte[(4 + addressLength) + 2];
            // Frame layout: version 5, command byte, reserved 0, address type (1 for IPv4, 4 for
            // IPv6), the raw address bytes, then two port bytes.
            request[0] = 5;
            request[1] = (Byte) cmd;
            request[2] = 0;
            request[3] = (Byte) (isIPv4 ? 1 : 4);
            Array.Copy(addressBytes, 0, request, 4, addressLength);
            request[4 + addressLength] = SocksUtil.uQetXHkKBs(port);
            request[(4 + addressLength) + 1] = SocksUtil.re(port);
            log.Debug("Sending request:");
            SocksUtil.mEXtE0c8tm(log, "  ", request);
            sock.Send(request);
        }

        /// <summary>
        /// Sends a request that names the host by domain name, using address type 3. The name
        /// length must fit in one byte, so names of 256 characters or more are refused before the
        /// handshake starts. A 9-character name gives a frame of 5 + 9 + 2 = 16 bytes.
        /// </summary>
        internal override void SendConnectRequest(SocksCommand cmd, BaseSocket sock, string address, int port) {
            if (address.Length >= 0x100) {
                int maxLength = 0x100;
                string message = "SOCKS5 Address too long - maximum {0} characters.";
                String[] messageArgs = new String[] { maxLength.ToString() };
                throw new SocksException(message, messageArgs);
            }
            this.PerformHandshake(sock);
            log.Debug("Building SOCKS request:");
            log.Debug("  Version      = 5");
            log.Debug("  Command      = " + cmd);
            log.Debug("  Address type = Domain name");
            log.Debug("  Address       = " + address);
            log.Debug("  Port          = " + port);
            Byte[] request = new Byte[((5 + address.Length) + 2)];
            request[0] = 5;
            request[1] = (Byte) cmd;
            request[2] = 0;
            request[3] = 3;
            // Byte 4 holds the name length, and the name itself starts at byte 5.
            request[4] = (Byte) address.Length;
            Byte[] addressBytes = SocksUtil.StringToBytes(address);
            Array.Copy(addressBytes, 0, request, 5, addressBytes.Length);
            request[5 + address.Length] = SocksUtil.uQetXHkKBs(port);
            request[(5 + address.Length) + 1] = SocksUtil.re(port);
            log.Debug("Sending request:");
            SocksUtil.mEXtE0c8tm(log, "  ", request);
            sock.Send(request);
        }

        /// <summary>
        /// Negotiates the authentication method. The request is version 5, a count byte, then one
        /// code per method. An empty or oversized list closes the socket and throws. The server's
        /// two-byte answer names the chosen code. That code is checked with mdFHuqLFLMP against the
        /// context's list, and the matching method object then receives the socket through
        /// rxcyuh6Z1nH.
        /// </summary>
        private void PerformHandshake(BaseSocket sock) {
            if (this.context.AuthMethods.Count == 0) {
                sock.Close();
                throw new SocksException("No SOCKS5 authentication methods defined.", new Object[0]);
            }
            int maxMethods = 0x100;
            // A count of 256 would wrap to 0 in the one-byte count field, so the list is limited
            // to 255 entries.
            if (this.context.AuthMethods.Count >= maxMethods) {
                sock.Close();
                string message = "Too many SOCKS5 authentication methods - max {0}.";
                String[] messageArgs = new String[] { maxMethods.ToString() };
                throw new SocksException(message, messageArgs);
            }
            log.Debug("SOCKS 5 Authentication Methods:");
            Byte[] request = new Byte[2 + this.context.AuthMethods.Count];
            request[0] = 5;
            request[1] = (Byte) this.context.AuthMethods.Count;
            int index = 0;
            // Method codes are written from offset 2 onward, in the list's enumeration order.
            foreach (Socks5AuthMethod method in this.context.AuthMethods) {
                log.Debug(method.ToString());
                request[2 + index] = method.tm6yuvOuIDH();
                index++;
            }
            log.Debug("Sending SOCKS5 handshake request:");
            SocksUtil.mEXtE0c8tm(log, "  ", request);
            sock.Send(request);
            Byte[] response = new Byte[2];
            sock.Receive(response);
            log.Debug("Response SOCKS5 handshake received:");
            SocksUtil.mEXtE0c8tm(log, "  ", response);
            // The negotiation ends if the reply version is not 5 or if the method byte is 0xFF,
            // which means none of the offered methods is acceptable.
            if (response[0] != 5 || response[1] == 0xff) {
                throw new SocksException("Version 5 SOCKS rejected.", new Object[0]);
            }
            byte selectedMethod = (Byte) response[1];
            if (!this.context.AuthMethods.mdFHuqLFLMP((Byte) selectedMethod)) {
                sock.Close();
                throw new SocksException("Error: Invalid authentication method selected by SOCKS5 server.", new Object[0]);
            }
            log.Debug("Selected authentication method = " + this.context.AuthMethods.GetByCode((Byte) selectedMethod));
            this.context.AuthMethods.GetByCode((Byte) selectedMethod).rxcyuh6Z1nH(sock);
        }

        /// <summary>
        /// Reads the server's reply in fixed-size pieces. First comes a 4-byte header of version,
        /// reply code, reserved byte and address type. Next comes the address, sized by that type,
        /// and then two more bytes. Each Receive depends on the previous one, so the reads must
        /// stay in this order.
        /// </summary>
        internal override void ReadBindResponse(BaseSocket sock) {
            Byte[] header = new Byte[4];
            sock.Receive(header);
            log.Debug("SOCKS5 Response received (1):");
            SocksUtil.mEXtE0c8tm(log, "  ", header);
            if (header[0] != 5) {
                throw new SocksException("Version 5 SOCKS rejected.", new Object[0]);
            }
            // Reply code 0 means success. Codes 1 to 8 map to fixed messages and anything else
            // becomes Unknown error. In every failing case the socket is closed before the
            // exception is thrown.
            if (header[1] != 0) {
                string message;
                switch (header[1]) {
                    case 1:
                        message = "General SOCKS server failure";
                        break;
                    case 2:
                        message = "Connection not allowed by ruleset";
                        break;
                    case 3:
                        message = "Network unreachable";
                        break;
                    case 4:
                        message = "Host unreachable";
                        break;
                    case 5:
                        message = "Connection refused";
                        break;
                    case 6:
                        message = "TTL expired";
                        break;
                    case 7:
                        message = "Command not supported";
                        break;
                    case 8:
                        message = "Address type not supported";
                        break;
                    default:
                        message = "Unknown error";
                        break;
                }
                sock.Close();
                throw new SocksException(message, new Object[0]);
            }
            // An address type other than 1, 3 or 4 reads no address bytes and leaves o5CtV45k1o
            // unchanged, so the next read takes the two bytes that follow the header.
            switch (header[3]) {
                case 1: {
                    Byte[] ipv4Bytes = new Byte[4];
                    sock.Receive(ipv4Bytes);
                    log.Debug("SOCKS5 Response received (2):");
                    SocksUtil.mEXtE0c8tm(log, "  ", ipv4Bytes);
                    StringBuilder ipv4Builder = new StringBuilder();
                    // Each byte is written as a decimal number, so bytes 192, 168, 1, 10 become
                    // 192.168.1.10.
                    foreach (byte part in ipv4Bytes) {
                        if (ipv4Builder.Length > 0) {
                            ipv4Builder.Append(".");
                        }
                        ipv4Builder.Append((int) part);
                    }
	                o5CtV45k1o = ipv4Builder.ToString();
	                break;
                }
                case 3: {
                    Byte[] lengthBytes = new Byte[1];
                    sock.Receive(lengthBytes);
                    log.Debug("SOCKS5 Response received (2a):");
                    SocksUtil.mEXtE0c8tm(log, "  ", lengthBytes);
                    Byte[] nameBytes = new Byte[lengthBytes[0]];
                    sock.Receive(nameBytes);
                    log.Debug("SOCKS5 Response received (2b):");
                    SocksUtil.mEXtE0c8tm(log, "  ", nameBytes);
                    StringBuilder nameBuilder = new StringBuilder();
                    // Each byte is cast straight to a char with no text decoding, so bytes 0x61
                    // 0x62 become ab.
                    foreach (byte character in nameBytes) {
                        nameBuilder.Append((char) character);
                    }
	                o5CtV45k1o = nameBuilder.ToString();
	                break;
                }
                case 4: {
                    Byte[] ipv6Bytes = new Byte[0x10];
                    sock.Receive(ipv6Bytes);
                    log.Debug("SOCKS5 Response received (2):");
                    SocksUtil.mEXtE0c8tm(log, "  ", ipv6Bytes);
                    StringBuilder ipv6Builder = new StringBuilder();
                    // The 16 bytes form 8 pairs, and wbGtkvsOWU combines each pair. Each group is
                    // written as uppercase hex with no leading zeros and no :: shortening, so a
                    // zero group prints as 0.
                    for (int group = 0; group < 8; group++) {
                        int groupValue = SocksUtil.wbGtkvsOWU(ipv6Bytes[group * 2], ipv6Bytes[(group * 2) + 1]);
                        if (group > 0) {
                            ipv6Builder.Append(":");
                        }
                        ipv6Builder.Append(groupValue.ToString("X"));
                    }
	                o5CtV45k1o = ipv6Builder.ToString();
	                break;
                }
            }
            if (o5CtV45k1o == HE1tQItr2s) {
                o5CtV45k1o = null;
            }
            Byte[] portBytes = new Byte[2];
            sock.Receive(portBytes);
            log.Debug("SOCKS5 Response received (3):");
            SocksUtil.mEXtE0c8tm(log, "  ", portBytes);
            // The last two bytes are combined by the same wbGtkvsOWU helper used for the IPv6
            // groups, and the result is stored in rc.
            rc = SocksUtil.wbGtkvsOWU(portBytes[0], portBytes[1]);
            log.Debug("Binding address is " + o5CtV45k1o + " " + rc);
        }

        static Socks5Connector() {
            log = Logger.GetLogger("Socks5Helper");
        }

    }
}
