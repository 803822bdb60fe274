// Missing core of 003, written from its callers (ExFTPClient, the recursive operations, ProxyControlSocket
// and ExFTPConnection): the plain FTP client EnterpriseDT.Net.Ftp.FTPClient over sockets, its control
// socket, and the remote file entries of a directory listing. Only the members that the callers use.
// The client is internal: it is reached only through ExFTPConnection.Connect, after its licence check
// (see there), which nothing passes in this build; no public class opens an FTP session without it.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Runtime.CompilerServices;
using EnterpriseDT.Util.Debug;

// the tests of the listing and reply parsing rules
[assembly: InternalsVisibleTo("Ftp.Tests")]

namespace EnterpriseDT.Net.Ftp
{
    /// <summary>
    /// The control connection: sends commands and reads the (possibly multi-line) replies.
    /// </summary>
    internal class FTPControlSocket
    {
        private Logger log = Logger.GetLogger("FTPControlSocket");

        private TcpClient client;
        private StreamReader reader;
        private StreamWriter writer;
        private string remoteHost;

        /// <summary>A command was sent.</summary>
        public event FTPMessageHandler CommandSent;

        /// <summary>A reply was received.</summary>
        public event FTPMessageHandler ReplyReceived;

        public FTPControlSocket(string remoteHost, int remotePort, int timeout, Encoding encoding)
        {
            this.remoteHost = remoteHost;
            client = new TcpClient();
            client.ReceiveTimeout = timeout;
            client.SendTimeout = timeout;
            client.Connect(remoteHost, remotePort);
            Stream stream = client.GetStream();
            reader = new StreamReader(stream, encoding);
            writer = new StreamWriter(stream, encoding);
            writer.NewLine = "\r\n";
            writer.AutoFlush = true;
        }

        /// <summary>The local address of the control connection (used for PORT).</summary>
        internal IPAddress LocalAddress
        {
            get { return ((IPEndPoint)client.Client.LocalEndPoint).Address; }
        }

        internal string RemoteHost
        {
            get { return remoteHost; }
        }

        /// <summary>Sends a command and returns the server's reply.</summary>
        public FTPReply SendCommand(string command)
        {
            string shown = command.StartsWith("PASS ") ? "PASS ********" : command;
            log.Debug("---> " + shown);
            FTPMessageHandler h = CommandSent;
            if (h != null) h(this, new FTPMessageEventArgs(shown));
            writer.WriteLine(command);
            return ReadReply();
        }

        /// <summary>
        /// Reads one reply. A multi-line reply starts with "ddd-" and ends with a line "ddd " with
        /// the same code.
        /// </summary>
        public FTPReply ReadReply()
        {
            string line = reader.ReadLine();
            if (line == null)
            {
                throw new IOException("The server closed the control connection");
            }
            List<string> lines = new List<string>();
            lines.Add(line);
            if (line.Length >= 4 && line[3] == '-')
            {
                string end = line.Substring(0, 3) + " ";
                do
                {
                    line = reader.ReadLine();
                    if (line == null)
                    {
                        throw new IOException("The server closed the control connection");
                    }
                    lines.Add(line);
                }
                while (!line.StartsWith(end));
            }
            FTPReply reply = ParseReply(lines.ToArray());
            foreach (string l in lines)
            {
                log.Debug(l);
                FTPMessageHandler h = ReplyReceived;
                if (h != null) h(this, new FTPMessageEventArgs(l));
            }
            return reply;
        }

        /// <summary>
        /// Makes a reply of the lines read: the code is the first 3 characters of the first line,
        /// the text what follows on the last line, the data the lines in between.
        /// </summary>
        public static FTPReply ParseReply(string[] lines)
        {
            string first = lines[0];
            if (first.Length < 3)
            {
                throw new FTPException("Invalid reply: '" + first + "'");
            }
            string code = first.Substring(0, 3);
            for (int i = 0; i < 3; i++)
            {
                if (!char.IsDigit(code[i]))
                {
                    throw new FTPException("Invalid reply: '" + first + "'");
                }
            }
            string last = lines[lines.Length - 1];
            string text = last.Length > 4 ? last.Substring(4) : "";
            string[] data = null;
            if (lines.Length > 1)
            {
                data = new string[lines.Length - 1];
                data[0] = first.Length > 4 ? first.Substring(4) : "";
                Array.Copy(lines, 1, data, 1, lines.Length - 2);
            }
            return new FTPReply(code, text, data);
        }

        /// <summary>Throws an FTPException unless the reply's code is one of the expected codes.</summary>
        public FTPReply ValidateReply(FTPReply reply, string[] expectedReplyCodes)
        {
            foreach (string code in expectedReplyCodes)
            {
                if (reply.ReplyCode == code) return reply;
            }
            throw new FTPException(reply.ReplyText, reply.ReplyCode);
        }

        public FTPReply ValidateReply(FTPReply reply, string expectedReplyCode)
        {
            return ValidateReply(reply, new string[] { expectedReplyCode });
        }

        /// <summary>
        /// Reads the data address from a PASV reply such as "Entering Passive Mode (h1,h2,h3,h4,p1,p2)".
        /// </summary>
        public static IPEndPoint ParsePassiveReply(string replyText)
        {
            int start = replyText.IndexOf('(');
            int end = start >= 0 ? replyText.IndexOf(')', start + 1) : -1;
            string numbers;
            if (start >= 0 && end > start)
            {
                numbers = replyText.Substring(start + 1, end - start - 1);
            }
            else
            {
                // some servers leave out the parentheses: the numbers start at the first digit
                int i = 0;
                while (i < replyText.Length && !char.IsDigit(replyText[i])) i++;
                numbers = replyText.Substring(i).Trim().TrimEnd('.');
            }
            string[] parts = numbers.Split(',');
            if (parts.Length != 6)
            {
                throw new FTPException("Malformed PASV reply: " + replyText);
            }
            int[] v = new int[6];
            for (int i = 0; i < 6; i++)
            {
                if (!int.TryParse(parts[i].Trim(), NumberStyles.None, CultureInfo.InvariantCulture, out v[i]) || v[i] > 255)
                {
                    throw new FTPException("Malformed PASV reply: " + replyText);
                }
            }
            IPAddress address = IPAddress.Parse(v[0] + "." + v[1] + "." + v[2] + "." + v[3]);
            return new IPEndPoint(address, (v[4] << 8) + v[5]);
        }

        /// <summary>
        /// Opens a data connection. Passive: asks the server for an address and connects to it.
        /// Active: listens on the control connection's local address and sends PORT.
        /// </summary>
        internal FTPDataSocket CreateDataSocket(FTPConnectMode mode, int timeout)
        {
            if (mode == FTPConnectMode.PASV)
            {
                FTPReply reply = ValidateReply(SendCommand("PASV"), "227");
                IPEndPoint ep = ParsePassiveReply(reply.ReplyText);
                // A server behind NAT may give its private or an unset address: connect to the control host.
                if (ep.Address.Equals(IPAddress.Any))
                {
                    ep = new IPEndPoint(((IPEndPoint)client.Client.RemoteEndPoint).Address, ep.Port);
                }
                TcpClient data = new TcpClient();
                data.ReceiveTimeout = timeout;
                data.SendTimeout = timeout;
                data.Connect(ep);
                return new FTPDataSocket(data);
            }
            TcpListener listener = new TcpListener(LocalAddress, 0);
            listener.Start(1);
            IPEndPoint local = (IPEndPoint)listener.LocalEndpoint;
            byte[] a = local.Address.GetAddressBytes();
            string port = a[0] + "," + a[1] + "," + a[2] + "," + a[3] + "," + (local.Port >> 8) + "," + (local.Port & 0xff);
            try
            {
                ValidateReply(SendCommand("PORT " + port), "200");
            }
            catch
            {
                listener.Stop();
                throw;
            }
            return new FTPDataSocket(listener, timeout);
        }

        public void Close()
        {
            try
            {
                client.Close();
            }
            catch (Exception ex)
            {
                log.Debug("Close(): " + ex.Message);
            }
        }
    }

    /// <summary>A data connection, connected (passive) or waiting for the server (active).</summary>
    internal class FTPDataSocket
    {
        private TcpClient client;
        private TcpListener listener;
        private int timeout;

        internal FTPDataSocket(TcpClient client)
        {
            this.client = client;
        }

        internal FTPDataSocket(TcpListener listener, int timeout)
        {
            this.listener = listener;
            this.timeout = timeout;
        }

        /// <summary>The data stream; in active mode it first accepts the server's connection.</summary>
        internal Stream GetStream()
        {
            if (client == null)
            {
                if (timeout > 0 && !listener.Server.Poll(timeout * 1000, SelectMode.SelectRead))
                {
                    listener.Stop();
                    throw new FTPException("The server did not open the data connection");
                }
                client = listener.AcceptTcpClient();
                client.ReceiveTimeout = timeout;
                client.SendTimeout = timeout;
                listener.Stop();
                listener = null;
            }
            return client.GetStream();
        }

        internal void Close()
        {
            if (client != null) client.Close();
            if (listener != null) listener.Stop();
        }
    }

    /// <summary>A remote file or directory read from a LIST line.</summary>
    public class FTPFile
    {
        private string name;
        private string raw;
        private long size;
        private bool dir;
        private bool link;
        private string linkedName;
        private string permissions;
        private string owner;
        private string group;
        private DateTime lastModified = DateTime.MinValue;

        public FTPFile(string raw, string name, long size, bool dir, DateTime lastModified)
        {
            this.raw = raw;
            this.name = name;
            this.size = size;
            this.dir = dir;
            this.lastModified = lastModified;
        }

        public string Name { get { return name; } set { name = value; } }
        public string Raw { get { return raw; } }
        public long Size { get { return size; } set { size = value; } }
        public bool Dir { get { return dir; } }
        public bool Link { get { return link; } internal set { link = value; } }
        public string LinkedName { get { return linkedName; } internal set { linkedName = value; } }
        public string Permissions { get { return permissions; } internal set { permissions = value; } }
        public string Owner { get { return owner; } internal set { owner = value; } }
        public string Group { get { return group; } internal set { group = value; } }
        public DateTime LastModified { get { return lastModified; } set { lastModified = value; } }

        public override string ToString()
        {
            return raw;
        }
    }

    /// <summary>
    /// Reads LIST lines in the two common formats: Unix ("drwxr-xr-x 2 owner group 4096 Jan 1 10:00 name")
    /// and Windows/IIS ("01-31-20  10:00AM  &lt;DIR&gt;  name").
    /// </summary>
    internal class FTPFileParser
    {
        private static readonly string[] unixDateFormats = { "MMM d yyyy", "MMM d HH:mm" };
        private static readonly string[] windowsDateFormats = { "MM-dd-yy hh:mmtt", "MM-dd-yyyy hh:mmtt", "MM-dd-yy HH:mm" };

        /// <summary>Returns the entry of a LIST line, or null for lines that are no entry ("total 12").</summary>
        public static FTPFile Parse(string line)
        {
            if (line == null) return null;
            string trimmed = line.Trim();
            if (trimmed.Length == 0 || trimmed.StartsWith("total ")) return null;
            if (char.IsDigit(trimmed[0])) return ParseWindows(line);
            return ParseUnix(line);
        }

        private static string[] Fields(string line, int count, out string rest)
        {
            string[] fields = new string[count];
            int pos = 0;
            for (int i = 0; i < count; i++)
            {
                while (pos < line.Length && line[pos] == ' ') pos++;
                int start = pos;
                while (pos < line.Length && line[pos] != ' ') pos++;
                if (start == pos)
                {
                    rest = null;
                    return null;
                }
                fields[i] = line.Substring(start, pos - start);
            }
            // the name is what follows the fields, after one separating space
            rest = pos < line.Length ? line.Substring(pos + 1) : "";
            return fields;
        }

        private static FTPFile ParseUnix(string line)
        {
            string rest;
            // permissions, links, owner, group, size, month, day, time-or-year
            string[] f = Fields(line, 8, out rest);
            if (f == null || rest.Length == 0)
            {
                throw new FormatException("Unrecognised LIST line: " + line);
            }
            long size;
            if (!long.TryParse(f[4], NumberStyles.None, CultureInfo.InvariantCulture, out size))
            {
                throw new FormatException("Unrecognised LIST line: " + line);
            }
            char type = f[0][0];
            string name = rest.TrimStart(' ');
            string linked = null;
            if (type == 'l')
            {
                int arrow = name.IndexOf(" -> ");
                if (arrow > 0)
                {
                    linked = name.Substring(arrow + 4);
                    name = name.Substring(0, arrow);
                }
            }
            DateTime modified = ParseUnixDate(f[5], f[6], f[7]);
            FTPFile file = new FTPFile(line, name, size, type == 'd', modified);
            file.Link = type == 'l';
            file.LinkedName = linked;
            file.Permissions = f[0];
            file.Owner = f[2];
            file.Group = f[3];
            return file;
        }

        /// <summary>
        /// "Jan 1 2020" or "Jan 1 10:00"; the second form has no year: it is the current year, or
        /// the year before when that date would lie more than a day in the future.
        /// </summary>
        private static DateTime ParseUnixDate(string month, string day, string timeOrYear)
        {
            DateTime result;
            if (timeOrYear.IndexOf(':') >= 0)
            {
                DateTime now = DateTime.Now;
                if (!DateTime.TryParseExact(month + " " + day + " " + now.Year + " " + timeOrYear, "MMM d yyyy HH:mm",
                    CultureInfo.InvariantCulture, DateTimeStyles.None, out result))
                {
                    return DateTime.MinValue;
                }
                if (result > now.AddDays(1)) result = result.AddYears(-1);
                return result;
            }
            if (DateTime.TryParseExact(month + " " + day + " " + timeOrYear, unixDateFormats[0],
                CultureInfo.InvariantCulture, DateTimeStyles.None, out result))
            {
                return result;
            }
            return DateTime.MinValue;
        }

        private static FTPFile ParseWindows(string line)
        {
            string rest;
            // date, time, <DIR> or size
            string[] f = Fields(line, 3, out rest);
            if (f == null || rest.Trim().Length == 0)
            {
                throw new FormatException("Unrecognised LIST line: " + line);
            }
            DateTime modified;
            if (!DateTime.TryParseExact(f[0] + " " + f[1], windowsDateFormats, CultureInfo.InvariantCulture,
                DateTimeStyles.None, out modified))
            {
                modified = DateTime.MinValue;
            }
            bool dir = f[2].Equals("<DIR>", StringComparison.OrdinalIgnoreCase);
            long size = 0;
            if (!dir && !long.TryParse(f[2], NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out size))
            {
                throw new FormatException("Unrecognised LIST line: " + line);
            }
            return new FTPFile(line, rest.TrimStart(' '), size, dir, modified);
        }
    }

    /// <summary>
    /// A plain FTP client: connect, login, directories, listings, transfers, delete, rename.
    /// </summary>
    internal class FTPClient
    {
        private Logger log = Logger.GetLogger("FTPClient");

        protected string m_remoteHost;
        protected int m_remotePort = -1;
        protected FTPControlSocket connection;
        protected FTPReply lastValidReply;
        private int timeout;
        private Encoding controlEncoding = Encoding.ASCII;
        private FTPConnectMode connectMode = FTPConnectMode.PASV;
        private FTPTransferType transferType = FTPTransferType.ASCII;

        /// <summary>A command was sent to the server.</summary>
        public event FTPMessageHandler CommandSent;

        /// <summary>A reply was received from the server.</summary>
        public event FTPMessageHandler ReplyReceived;

        public string RemoteHost
        {
            get { return m_remoteHost; }
            set { CheckNotConnected("RemoteHost"); m_remoteHost = value; }
        }

        /// <summary>The control port; a negative value means 21.</summary>
        public int ControlPort
        {
            get { return m_remotePort; }
            set { CheckNotConnected("ControlPort"); m_remotePort = value; }
        }

        /// <summary>Timeout of connects and reads in milliseconds (0 = none).</summary>
        public int Timeout
        {
            get { return timeout; }
            set { timeout = value; }
        }

        public Encoding ControlEncoding
        {
            get { return controlEncoding; }
            set { CheckNotConnected("ControlEncoding"); controlEncoding = value; }
        }

        public FTPConnectMode ConnectMode
        {
            get { return connectMode; }
            set { connectMode = value; }
        }

        public bool IsConnected
        {
            get { return connection != null; }
        }

        public FTPReply LastValidReply
        {
            get { return lastValidReply; }
        }

        /// <summary>The transfer type; sent to the server (TYPE A / TYPE I) when connected.</summary>
        public FTPTransferType TransferType
        {
            get { return transferType; }
            set
            {
                if (connection != null)
                {
                    string type = value == FTPTransferType.ASCII ? "A" : "I";
                    lastValidReply = connection.ValidateReply(connection.SendCommand("TYPE " + type), "200");
                }
                transferType = value;
            }
        }

        /// <summary>Opens the control connection and reads the server's greeting.</summary>
        public virtual void Connect()
        {
            if (m_remoteHost == null)
            {
                throw new FTPException("RemoteHost not set.");
            }
            if (m_remotePort < 0) m_remotePort = 21;
            log.Debug("Connecting to " + m_remoteHost + ":" + m_remotePort);
            FTPControlSocket conn = new FTPControlSocket(m_remoteHost, m_remotePort, timeout, controlEncoding);
            conn.CommandSent += delegate(object s, FTPMessageEventArgs e) { FTPMessageHandler h = CommandSent; if (h != null) h(this, e); };
            conn.ReplyReceived += delegate(object s, FTPMessageEventArgs e) { FTPMessageHandler h = ReplyReceived; if (h != null) h(this, e); };
            connection = conn;
            Validate();
        }

        /// <summary>Reads the greeting: 220 (ready), after a 120 (ready soon) if need be.</summary>
        protected void Validate()
        {
            try
            {
                FTPReply reply = connection.ReadReply();
                if (reply.ReplyCode == "120") reply = connection.ReadReply();
                lastValidReply = connection.ValidateReply(reply, "220");
            }
            catch
            {
                connection.Close();
                connection = null;
                throw;
            }
        }

        /// <summary>USER, then PASS when the server asks for it (331).</summary>
        public void Login(string user, string password)
        {
            CheckConnected();
            FTPReply reply = connection.ValidateReply(connection.SendCommand("USER " + user), new string[] { "230", "331" });
            if (reply.ReplyCode == "331")
            {
                reply = connection.ValidateReply(connection.SendCommand("PASS " + password), new string[] { "230", "202" });
            }
            lastValidReply = reply;
        }

        public void ChDir(string dir)
        {
            lastValidReply = Command("CWD " + dir, "200", "250");
        }

        public void CdUp()
        {
            lastValidReply = Command("CDUP", "200", "250");
        }

        /// <summary>The current directory: the quoted name of the 257 reply ("" in quotes stands for ").</summary>
        public string Pwd()
        {
            lastValidReply = Command("PWD", "257");
            return ParsePwdReply(lastValidReply.ReplyText);
        }

        public static string ParsePwdReply(string replyText)
        {
            int start = replyText.IndexOf('"');
            if (start < 0) return replyText.Trim();
            StringBuilder dir = new StringBuilder();
            for (int i = start + 1; i < replyText.Length; i++)
            {
                if (replyText[i] == '"')
                {
                    if (i + 1 < replyText.Length && replyText[i + 1] == '"')
                    {
                        dir.Append('"');
                        i++;
                    }
                    else
                    {
                        break;
                    }
                }
                else
                {
                    dir.Append(replyText[i]);
                }
            }
            return dir.ToString();
        }

        public void MkDir(string dir)
        {
            lastValidReply = Command("MKD " + dir, "200", "250", "257");
        }

        public void RmDir(string dir)
        {
            lastValidReply = Command("RMD " + dir, "200", "250", "257");
        }

        public void Delete(string remoteFile)
        {
            lastValidReply = Command("DELE " + remoteFile, "200", "250");
        }

        public void Rename(string from, string to)
        {
            lastValidReply = Command("RNFR " + from, "350");
            lastValidReply = Command("RNTO " + to, "250");
        }

        /// <summary>Sends a raw command; the reply must have one of the valid codes (any when none given).</summary>
        public FTPReply Quote(string command, string[] validCodes)
        {
            CheckConnected();
            FTPReply reply = connection.SendCommand(command);
            if (validCodes != null && validCodes.Length > 0)
            {
                reply = connection.ValidateReply(reply, validCodes);
            }
            lastValidReply = reply;
            return reply;
        }

        /// <summary>SITE command; false when the server does not implement it (202).</summary>
        public bool Site(string command)
        {
            lastValidReply = Command("SITE " + command, "200", "202", "250");
            return lastValidReply.ReplyCode != "202";
        }

        /// <summary>Names (NLST) or full lines (LIST) of a directory; "no files" replies give an empty list.</summary>
        public string[] Dir(string dirname, bool full)
        {
            string command = (full ? "LIST" : "NLST") + (dirname != null && dirname.Length > 0 ? " " + dirname : "");
            List<string> lines = new List<string>();
            FTPDataSocket data = OpenData(command, true);
            if (data != null)
            {
                using (StreamReader reader = new StreamReader(data.GetStream(), controlEncoding))
                {
                    string line;
                    while ((line = reader.ReadLine()) != null)
                    {
                        if (line.Length > 0) lines.Add(line);
                    }
                }
                data.Close();
                lastValidReply = connection.ValidateReply(connection.ReadReply(), new string[] { "226", "250" });
            }
            return lines.ToArray();
        }

        public string[] Dir(string dirname)
        {
            return Dir(dirname, false);
        }

        public FTPFile[] DirDetails(string dirname)
        {
            List<FTPFile> files = new List<FTPFile>();
            foreach (string line in Dir(dirname, true))
            {
                FTPFile file = FTPFileParser.Parse(line);
                if (file != null && file.Name != "." && file.Name != "..") files.Add(file);
            }
            return files.ToArray();
        }

        /// <summary>Downloads remoteFile to the local file localPath.</summary>
        public void Get(string localPath, string remoteFile)
        {
            FTPDataSocket data = OpenData("RETR " + remoteFile, false);
            try
            {
                using (FileStream output = new FileStream(localPath, FileMode.Create, FileAccess.Write))
                {
                    data.GetStream().CopyTo(output);
                }
            }
            finally
            {
                data.Close();
            }
            lastValidReply = connection.ValidateReply(connection.ReadReply(), new string[] { "226", "250" });
        }

        /// <summary>Uploads the local file localPath to remoteFile (STOR, or APPE when appending).</summary>
        public void Put(string localPath, string remoteFile, bool append)
        {
            using (FileStream input = new FileStream(localPath, FileMode.Open, FileAccess.Read))
            {
                FTPDataSocket data = OpenData((append ? "APPE " : "STOR ") + remoteFile, false);
                try
                {
                    Stream output = data.GetStream();
                    input.CopyTo(output);
                    output.Flush();
                }
                finally
                {
                    data.Close();
                }
            }
            lastValidReply = connection.ValidateReply(connection.ReadReply(), new string[] { "226", "250" });
        }

        public void Put(string localPath, string remoteFile)
        {
            Put(localPath, remoteFile, false);
        }

        /// <summary>QUIT, then closes the control connection.</summary>
        public void Quit()
        {
            CheckConnected();
            try
            {
                lastValidReply = connection.ValidateReply(connection.SendCommand("QUIT"), new string[] { "221", "226" });
            }
            finally
            {
                QuitImmediately();
            }
        }

        /// <summary>Closes the control connection without QUIT.</summary>
        public void QuitImmediately()
        {
            if (connection != null)
            {
                connection.Close();
                connection = null;
            }
        }

        /// <summary>
        /// Opens a data connection and sends the command; null when a listing finds no files
        /// (450/550 with emptyOnMissing).
        /// </summary>
        private FTPDataSocket OpenData(string command, bool emptyOnMissing)
        {
            CheckConnected();
            FTPDataSocket data = connection.CreateDataSocket(connectMode, timeout);
            FTPReply reply;
            try
            {
                reply = connection.SendCommand(command);
            }
            catch
            {
                data.Close();
                throw;
            }
            if (emptyOnMissing && (reply.ReplyCode == "450" || reply.ReplyCode == "550"))
            {
                data.Close();
                lastValidReply = reply;
                return null;
            }
            try
            {
                lastValidReply = connection.ValidateReply(reply, new string[] { "125", "150" });
            }
            catch
            {
                data.Close();
                throw;
            }
            return data;
        }

        private FTPReply Command(string command, params string[] validCodes)
        {
            CheckConnected();
            return connection.ValidateReply(connection.SendCommand(command), validCodes);
        }

        private void CheckConnected()
        {
            if (connection == null)
            {
                throw new FTPException("The FTP client has not yet connected to the server");
            }
        }

        private void CheckNotConnected(string property)
        {
            if (connection != null)
            {
                throw new FTPException("Cannot set " + property + " while connected");
            }
        }
    }
}
