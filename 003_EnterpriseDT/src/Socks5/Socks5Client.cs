/*
 * Builds and exchanges SOCKS version 5 messages over a BaseSocket for a proxy client. Each
 * SendRequest overload first runs Negotiate, which offers the context's authentication methods,
 * reads the server's choice and hands the socket to that method. It then sends a request with the
 * given command and either a raw IPv4/IPv6 address or a domain name. ReadReply is called
 * afterwards: it turns a failure code into a SocksException, and otherwise stores the reported
 * address in EdEwjabfTU and the port in fKHwsuM21Z.
 */
using System;
using System.Net;
using System.Text;
using System.Net.Sockets;
using EnterpriseDT.Net;
using EnterpriseDT.Util;
using EnterpriseDT.Util.Debug;
using Socks5Support;
using EnterpriseDT.Util.Socks;

namespace Socks5{
  internal class Socks5Client : Socks5ClientBase{
    /// <summary>
    /// This is an exclusive upper bound for counts sent in a single byte, so a domain name may have
    /// at most 255 characters and at most 255 authentication methods may be offered.
    /// </summary>
    private const int MaxLength = 0x100;
    private static readonly Logger log;
    private Socks5Context context;
    internal Socks5Client(Socks5Context context){
      this.context = context;
    }
    internal override void SendRequest(SocksCommand command, BaseSocket s, IPAddress target, int port){
      bool isIpv4 = true;
      // Only IPv4 and IPv6 addresses can be encoded. The families are compared by name, so
      // InterNetwork and InterNetworkV6 match their AddressFamily counterparts.
      if (target.AddressFamily.ToString() != ProtocolFamily.InterNetwork.ToString() && target.AddressFamily.ToString() != ProtocolFamily.InterNetworkV6.ToString()){
        throw new SocksException("Invalid IPAddress type, {0}.", target.AddressFamily);
      }
      isIpv4 = target.AddressFamily.ToString() == ProtocolFamily.InterNetwork.ToString();
      // Authentication has to finish before the request is sent, because the server expects the
      // request only after the method exchange.
      Negotiate(s);
      byte[] addr = target.GetAddressBytes();
      log.Debug("Building SOCKS request:");
      log.Debug("  Version      = 5");
      log.Debug("  Command      = " + (object)command);
      log.Debug("  Address type = " + (isIpv4 ? "IPV4" : "IPV6"));
      log.Debug("  Address       = " + Socks5ClientBase.igJwSHLrlj(addr));
      log.Debug("  Port          = " + (object)port);
      // The request holds version 5, the command, a reserved zero, the address type (1 for IPv4, 4
      // for IPv6), the address and two port bytes. An IPv4 target gives 4 + 4 + 2 = 10 bytes, and
      // IPv6 gives 22.
      int len = isIpv4 ? 4 : 16;
      byte[] socksReq = new byte[4 + len + 2];
      socksReq[0] = 0x05;
      socksReq[1] = (byte)command;
      socksReq[2] = 0x00;
      socksReq[3] = (byte)(isIpv4 ? 0x01 : 0x04);
      Array.Copy((Array)addr, 0, (Array)socksReq, 4, len);
      // The port bytes from deOwRSQY89 and J7gwfISUTU are placed in that order directly after the
      // address.
      socksReq[4 + len] = deOwRSQY89(port);
      socksReq[4 + len + 1] = J7gwfISUTU(port);
      log.Debug("Sending request:");
      s9AwLc7Q5Y(log, "  ", socksReq);
      s.Send(socksReq);
    }
    internal override void SendRequest(SocksCommand command, BaseSocket s, string target, int port){
      // The name's length is sent in the single byte at index 4, so names of 256 or more
      // characters are rejected before anything is sent.
      if (target.Length >= MaxLength){
        throw new SocksException("SOCKS5 Address too long - maximum {0} characters.", MaxLength);
      }
      Negotiate(s);
      log.Debug("Building SOCKS request:");
      log.Debug("  Version      = 5");
      log.Debug("  Command      = " + (object)command);
      log.Debug("  Address type = Domain name");
      log.Debug("  Address       = " + target);
      log.Debug("  Port          = " + (object)port);
      // Address type 3 marks a domain name, and a length byte precedes the name. An 11-character
      // name gives 5 + 11 + 2 = 18 bytes.
      byte[] socksReq = new byte[5 + target.Length + 2];
      socksReq[0] = 0x05;
      socksReq[1] = (byte)command;
      socksReq[2] = 0x00;
      socksReq[3] = 0x03;
      socksReq[4] = (byte)target.Length;
      byte[] AddressBytes = Socks5ClientBase.nnYwENbufk(target);
      Array.Copy((Array)AddressBytes, 0, (Array)socksReq, 5, AddressBytes.Length);
      socksReq[5 + target.Length] = deOwRSQY89(port);
      socksReq[5 + target.Length + 1] = J7gwfISUTU(port);
      log.Debug("Sending request:");
      s9AwLc7Q5Y(log, "  ", socksReq);
      s.Send(socksReq);
    }
    private void Negotiate(BaseSocket s){
      // The method count must fit in one nonzero byte. If either bound fails, the socket is closed
      // before the exception is thrown.
      if (context.AuthMethods.Count == 0){
        s.Close();
        throw new SocksException("No SOCKS5 authentication methods defined.");
      }
      if (context.AuthMethods.Count >= MaxLength){
        s.Close();
        throw new SocksException("Too many SOCKS5 authentication methods - max {0}.", MaxLength);
      }
      log.Debug("SOCKS 5 Authentication Methods:");
      // The greeting is version 5, the method count, and then one GetCode value per method, in the
      // list's iteration order.
      byte[] socksReq = new byte[2 + context.AuthMethods.Count];
      socksReq[0] = 0x05;
      socksReq[1] = (byte)context.AuthMethods.Count;
      int n = 0;
      foreach (Socks5AuthMethod authMethod in context.AuthMethods){
        log.Debug(authMethod.ToString());
        socksReq[2 + n] = authMethod.GetCode();
        ++n;
      }
      log.Debug("Sending SOCKS5 handshake request:");
      s9AwLc7Q5Y(log, "  ", socksReq);
      s.Send(socksReq);
      {
        byte[] socksResp = new byte[2];
        s.Receive(socksResp);
        log.Debug("Response SOCKS5 handshake received:");
        s9AwLc7Q5Y(log, "  ", socksResp);
        // The server answers with its version and the chosen method. A value of 0xFF means it
        // accepted none of the offered methods.
        if (socksResp[0] != 0x05 || socksResp[1] == 0xff){
          throw new SocksException("Version 5 SOCKS rejected.");
        }
        {
          byte authMethodId = socksResp[1];
          // A method that was never offered is refused and the socket is closed. Otherwise, the
          // matching method object runs its own exchange on the socket through dJxpflKNK00.
          if (!context.AuthMethods.rnxyfTnk9bc(authMethodId)){
            s.Close();
            throw new SocksException("Error: Invalid authentication method selected by SOCKS5 server.");
          }
          log.Debug("Selected authentication method = " + (object)context.AuthMethods.Ouoyf9crrQX(authMethodId));
          context.AuthMethods.Ouoyf9crrQX(authMethodId).dJxpflKNK00(s);
        }
      }
    }
    internal override void ReadReply(BaseSocket s){
      // The header holds the version, reply code, reserved byte and address type. The address and
      // port follow in separate reads.
      byte[] socksReq = new byte[4];
      s.Receive(socksReq);
      log.Debug("SOCKS5 Response received (1):");
      s9AwLc7Q5Y(log, "  ", socksReq);
      if (socksReq[0] != 0x05){
        throw new SocksException("Version 5 SOCKS rejected.");
      }
      // Any nonzero reply code is a failure. The code is mapped to a message, with unlisted codes
      // reported as Unknown error, and the socket is closed before throwing.
      if (socksReq[1] != 0x00){
        string errorMessage = null;
        switch (socksReq[1]) {
          case 0x01: errorMessage = "General SOCKS server failure"; break;
          case 0x02: errorMessage = "Connection not allowed by ruleset"; break;
          case 0x03: errorMessage = "Network unreachable"; break;
          case 0x04: errorMessage = "Host unreachable"; break;
          case 0x05: errorMessage = "Connection refused"; break;
          case 0x06: errorMessage = "TTL expired"; break;
          case 0x07: errorMessage = "Command not supported"; break;
          case 0x08: errorMessage = "Address type not supported"; break;
          default: errorMessage = "Unknown error"; break;
        }
        s.Close();
        throw new SocksException(errorMessage);
      }
      byte addrType = socksReq[3];
      switch (addrType){
        case 0x01:
        {
          byte[] ipv4Bytes = new byte[4];
          s.Receive(ipv4Bytes);
          log.Debug("SOCKS5 Response received (2):");
          s9AwLc7Q5Y(log, "  ", ipv4Bytes);
          // The bytes are written as decimals joined by dots, so 192, 168, 0, 1 becomes
          // 192.168.0.1.
          StringBuilder addrSB = new StringBuilder();
          foreach (byte element in ipv4Bytes){
            if (addrSB.Length > 0){
              addrSB.Append(".");
            }
            addrSB.Append((int)element);
          }
          EdEwjabfTU = addrSB.ToString();
        }
        break;
        case 0x03:
        {
          byte[] lenBytes = new byte[1];
          s.Receive(lenBytes);
          log.Debug("SOCKS5 Response received (2a):");
          s9AwLc7Q5Y(log, "  ", lenBytes);
          // The name is 0 to 255 bytes long. Each byte becomes one char directly, without a text
          // decoder.
          byte[] domainBytes = new byte[lenBytes[0]];
          s.Receive(domainBytes);
          log.Debug("SOCKS5 Response received (2b):");
          s9AwLc7Q5Y(log, "  ", domainBytes);
          StringBuilder addrSB = new StringBuilder();
          foreach (byte element in domainBytes){
            addrSB.Append((char)element);
          }
          EdEwjabfTU = addrSB.ToString();
        }
        break;
        case 0x04: {
          byte[] ipv6Bytes = new byte[16];
          s.Receive(ipv6Bytes);
          log.Debug("SOCKS5 Response received (2):");
          s9AwLc7Q5Y(log, "  ", ipv6Bytes);
          StringBuilder addrSB = new StringBuilder();
          // IPv6 Chunk
          for (int i = 0; i < 8; i++){
            // Each pair of bytes goes through tWfwVLVnWH and is written as uppercase hex without
            // padding or zero compression. A group value of 3512 prints as DB8.
            int IPv6Chunk = tWfwVLVnWH(ipv6Bytes[i * 2], ipv6Bytes[i * 2 + 1]);
            if (i > 0){
              addrSB.Append(":");
            }
            addrSB.Append(IPv6Chunk.ToString("X"));
          }
          EdEwjabfTU = addrSB.ToString();
        }
        break;
      }
      // A reported address equal to MNrwmaH3yo is stored as null instead.
      if (EdEwjabfTU == MNrwmaH3yo){
        EdEwjabfTU = null;
      }
      byte[] portBytes = new byte[2];
      s.Receive(portBytes);
      log.Debug("SOCKS5 Response received (3):");
      s9AwLc7Q5Y(log, "  ", portBytes);
      // The two port bytes are read after the address and combined by tWfwVLVnWH.
      fKHwsuM21Z = tWfwVLVnWH(portBytes[0], portBytes[1]);
      log.Debug("Binding address is " + EdEwjabfTU + " " + fKHwsuM21Z);
    }
    static Socks5Client(){
      // This runs once for the type, and every Socks5Client shares the logger named Socks5Helper.
      log = Logger.GetLogger("Socks5Helper");
    }
  }
  }
