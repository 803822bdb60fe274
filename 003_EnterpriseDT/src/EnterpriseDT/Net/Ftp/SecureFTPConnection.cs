// Missing core of 003, written from its callers (the script commands and 020 Admin's SFTP upload):
// EnterpriseDT.Net.Ftp.SecureFTPConnection, the FTPS/SFTP/SCP connection component. Connect checks
// the licence as ExFTPConnection does (see there); only the members that the callers use.
using System;
using System.Collections.Generic;
using System.IO;
using EnterpriseDT.Net.Ftp.Ssl;
using EnterpriseDT.Net.Ssh;
using EnterpriseDT.Util.License;

namespace EnterpriseDT.Net.Ftp
{
    /// <summary>The SSH host keys a secure connection accepts, per host.</summary>
    public class SSHFTPKnownHostsManager
    {
        private readonly Dictionary<string, List<string>> hosts = new Dictionary<string, List<string>>(StringComparer.OrdinalIgnoreCase);

        /// <summary>Adds the public key held in the given key file for a host.</summary>
        public void AddKnownHost(string host, string publicKeyFile)
        {
            if (!File.Exists(publicKeyFile))
            {
                throw new FileNotFoundException("Public key file not found", publicKeyFile);
            }
            Add(host, File.ReadAllText(publicKeyFile).Trim());
        }

        /// <summary>
        /// Loads an OpenSSH known_hosts file: "host[,host...] keytype key" lines; '#' lines and
        /// blank lines are skipped.
        /// </summary>
        public void LoadKnownHosts(string knownHostsFile)
        {
            foreach (string raw in File.ReadAllLines(knownHostsFile))
            {
                string line = raw.Trim();
                if (line.Length == 0 || line.StartsWith("#")) continue;
                int space = line.IndexOf(' ');
                if (space <= 0) continue;
                string key = line.Substring(space + 1).Trim();
                foreach (string host in line.Substring(0, space).Split(','))
                {
                    Add(host, key);
                }
            }
        }

        public bool IsKnownHost(string host)
        {
            return hosts.ContainsKey(host);
        }

        private void Add(string host, string key)
        {
            List<string> keys;
            if (!hosts.TryGetValue(host, out keys))
            {
                keys = new List<string>();
                hosts[host] = keys;
            }
            if (!keys.Contains(key)) keys.Add(key);
        }
    }

    public class SecureFTPConnection : ExFTPConnection
    {
        private SecureFTPServerValidationType serverValidation = SecureFTPServerValidationType.Automatic;
        private readonly SSHFTPKnownHostsManager knownHosts = new SSHFTPKnownHostsManager();
        private string clientPrivateKeyFile;
        private string clientPrivateKeyPassphrase;
        private AuthenticationType authenticationMethod = AuthenticationType.Password;
        private SSLFTPSSLVersion maxSSLVersion = SSLFTPSSLVersion.DETECT;
        private SSLFTPCertificate clientCertificate;
        private string serverCommonName;

        public SecureFTPServerValidationType ServerValidation
        {
            get { return serverValidation; }
            set { serverValidation = value; }
        }

        public SSHFTPKnownHostsManager KnownHosts
        {
            get { return knownHosts; }
        }

        public string ClientPrivateKeyFile
        {
            get { return clientPrivateKeyFile; }
            set { clientPrivateKeyFile = value; }
        }

        public string ClientPrivateKeyPassphrase
        {
            get { return clientPrivateKeyPassphrase; }
            set { clientPrivateKeyPassphrase = value; }
        }

        public AuthenticationType AuthenticationMethod
        {
            get { return authenticationMethod; }
            set { authenticationMethod = value; }
        }

        public SSLFTPSSLVersion MaxSSLVersion
        {
            get { return maxSSLVersion; }
            set { maxSSLVersion = value; }
        }

        public SSLFTPCertificate ClientCertificate
        {
            get { return clientCertificate; }
            set { clientCertificate = value; }
        }

        /// <summary>The name expected in the server certificate (default: ServerAddress).</summary>
        public string ServerCommonName
        {
            get { return serverCommonName ?? ServerAddress; }
            set { serverCommonName = value; }
        }

        /// <summary>
        /// The secure connection is licensed only for the edition that SSLFTPClient.CheckLicense
        /// accepts.
        /// </summary>
        protected override void CheckLicense()
        {
            licenseProperties = new LicenseProperties(owner, key);
            licenseProperties.CheckLicense("SecureFTPConnection", new NorremexProduct[] { NorremexProduct.MelbeTra });
        }

        /// <summary>Changes the permissions of a remote file (SFTP), e.g. ChangeMode("644", "a.txt").</summary>
        public void ChangeMode(string mode, string remoteFile)
        {
            throw NoClient();
        }
    }
}
