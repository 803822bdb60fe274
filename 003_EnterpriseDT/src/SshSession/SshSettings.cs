/*
 * Holds the settings for one SSH session: algorithm preference lists, authentication type and
 * credentials, terminal type and size, channel window and packet sizes, timeout, keep-alive and
 * reconnect flags. Most values sit behind plain get and set methods or properties that store what
 * they are given without checks; only the Timeout setter alters its input. The constructor fills
 * in defaults, and Clone builds a new instance from this one's field values.
 */
using System;
using System.Security.Cryptography;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Net.Ssh;
using AuthenticationType = EnterpriseDT.Net.Ssh.AuthenticationType;

namespace SshSession
{ 
    /// <summary>
    /// SSH specific settings
    /// </summary>
    internal class SshSettings : ICloneable  
    {
        /// <summary>
        /// The algorithm arrays are kept by reference and copied neither on set nor on get, so a
        /// caller editing a returned array changes these settings directly.
        /// </summary>
        KeyExchangeMethod[] keyExchangeMethods;
        CipherAlgorithm[] cipherAlgorithms;
        PublicKeyAlgorithm[] publicKeyAlgorithms;
        CompressionAlgorithm[] compressionAlgorithms;
        MACAlgorithm[] macAlgorithms;
        /// <summary>
        /// Starts as AuthenticationType.Password, set by the constructor.
        /// </summary>
        AuthenticationType authenticationType;

        public KeyExchangeMethod[] GetKeyExchangeMethods()
        {
            return keyExchangeMethods;
        }

        public void SetKeyExchangeMethods(KeyExchangeMethod[] methods) {
            keyExchangeMethods = methods;
        }
        
        public CipherAlgorithm[] GetCipherAlgorithms() {
            return cipherAlgorithms;
        }

        public void SetCipherAlgorithms(CipherAlgorithm[] algorithms) {
            cipherAlgorithms = algorithms;
        }
        
        public PublicKeyAlgorithm[] GetPublicKeyAlgorithms() {
            return publicKeyAlgorithms;
        }

        public void SetPublicKeyAlgorithms(PublicKeyAlgorithm[] algorithms) {
            publicKeyAlgorithms = algorithms;
        }
        
        public CompressionAlgorithm[] GetCompressionAlgorithms() {
            return compressionAlgorithms;
        }

        public void SetCompressionAlgorithms(CompressionAlgorithm[] algorithms) {
            compressionAlgorithms = algorithms;
        }
        
        public MACAlgorithm[] GetMacAlgorithms() {
            return macAlgorithms;
        }
        public void SetMacAlgorithms(MACAlgorithm[] algorithms)
        {
            macAlgorithms = algorithms;
        }

        public AuthenticationType GetAuthenticationType() {
            return authenticationType;
        }

        public void SetAuthenticationType(AuthenticationType type) {
            authenticationType = type;
        }

        /// <summary>
        /// UserName, Password and Passphrase are plain strings held as given; the constructor sets
        /// none of them, so they start null.
        /// </summary>
        string userName;
        public string UserName
        { 
            get
            {
                return userName;
            }
            set
            {
                userName = value;
            }
        }
        
        string password;
        public string Password
        { 
            get
            {
                return password;
            }
            set
            {
                password = value;
            }
        }

        string passphrase;
        public string Passphrase
        { 
            get
            {
                return passphrase;
            }
            set
            {
                passphrase = value;
            }
        }

        string sessionName;

        public string GetSessionName()
        {
            return sessionName;
        }

        public void SetSessionName(string name)
        {
            sessionName = name;
        }

        /// <summary>
        /// The identifier array is stored and returned by reference and starts null; Clone hands
        /// the same array to the copy.
        /// </summary>
        byte[] sessionIdentifier;


        public byte[] GetSessionIdentifier()
        {
            return sessionIdentifier;
        }

        public void SetSessionIdentifier(byte[] identifier)
        {
            sessionIdentifier = identifier;
        }

        bool autoReconnect;

        public bool GetAutoReconnect()
        {
            return autoReconnect;
        }

        public void SetAutoReconnect(bool enabled)
        {
            autoReconnect = enabled;
        }

        /// <summary>
        /// The constructor does not set this, so it starts at the enum's default value.
        /// </summary>
        KeyVerificationMode keyVerification;

        public KeyVerificationMode GetKeyVerification()
        {
            return keyVerification;
        }

        public void SetKeyVerification(KeyVerificationMode mode)
        {
            keyVerification = mode;
        }
        
        /// <summary>
        /// SSH connection timeout
        /// </summary>
        int timeout;
        
        /// <summary>
        /// Non-positive input is stored as -1 and positive input as given: setting 0 or -5 reads
        /// back -1, and setting 30 reads back 30.
        /// </summary>
        internal int Timeout
        { 
            get
            {
                return timeout;
            }
            set
            {
                if (value <= 0)
                {
                    timeout = -1;
                    return;
                }
                timeout = value;
            }
        }
        


        string terminalType;

        public string GetTerminalType()
        {
            return terminalType;
        }

        public void SetTerminalType(string type)
        {
            terminalType = type;
        }

        /// <summary>
        /// Columns and rows default to 80 and 25, alongside the terminal type vt100.
        /// </summary>
        int terminalColumns;

        public int GetTerminalColumns()
        {
            return terminalColumns;
        }

        public void SetTerminalColumns(int columns)
        {
            terminalColumns = columns;
        }

        int terminalRows;

        public int GetTerminalRows()
        {
            return terminalRows;
        }

        public void SetTerminalRows(int rows)
        {
            terminalRows = rows;
        }

        /// <summary>
        /// The constructor leaves this unset, so it starts at 0, as does keepAliveInterval.
        /// </summary>
        int windowAdjustSize;

        public int GetWindowAdjustSize()
        {
            return windowAdjustSize;
        }

        public void SetWindowAdjustSize(int size)
        {
            windowAdjustSize = size;
        }

        int keepAliveInterval;

        public int GetKeepAliveInterval()
        {
            return keepAliveInterval;
        }

        public void SetKeepAliveInterval(int interval)
        {
            keepAliveInterval = interval;
        }

        /// <summary>
        /// Defaults to a new RNGCryptoServiceProvider. Clone does not copy this field, so a clone
        /// keeps the fresh generator that its own constructor creates.
        /// </summary>
        RandomNumberGenerator randomGenerator;

        public RandomNumberGenerator GetRandomGenerator()
        {
            return randomGenerator;
        }

        public void SetRandomGenerator(RandomNumberGenerator generator)
        {
            randomGenerator = generator;
        }

        
        bool enablePty;

        public bool GetEnablePty()
        {
            return enablePty;
        }

        public void SetEnablePty(bool enabled)
        {
            enablePty = enabled;
        }

        /// <summary>
        /// Defaults to 1024 * 1024 - 1, which is 1,048,575; maxPacketSize defaults to 65535.
        /// </summary>
        int initialWindowSize;

        public int GetInitialWindowSize()
        {
            return initialWindowSize;
        }

        public void SetInitialWindowSize(int size)
        {
            initialWindowSize = size;
        }

        int maxPacketSize;

        public int GetMaxPacketSize()
        {
            return maxPacketSize;
        }

        public void SetMaxPacketSize(int size)
        {
            maxPacketSize = size;
        }
        
        /// <summary>
        /// Defaults to true, set by the constructor.
        /// </summary>
        bool sendInitialWindowAdjust;

        // Send Initial Window Size on channel creation
        public bool SendInitialWindowAdjust
        {
            get
            {
                return sendInitialWindowAdjust;
            }
            set
            {
                sendInitialWindowAdjust = value;
            }
        }
        
        /// <summary>
        /// Writes fields directly, so setter logic such as the Timeout mapping is bypassed here.
        /// </summary>
        public SshSettings()
        {
            timeout = -1;
            randomGenerator = new RNGCryptoServiceProvider();
            authenticationType = AuthenticationType.Password;
            terminalType = "vt100";
            terminalColumns = 80;
            terminalRows = 25;
            // Every preference list except the cipher list begins with its enum's default value,
            // followed by named members.
            keyExchangeMethods = new KeyExchangeMethod[] { default(KeyExchangeMethod), KeyExchangeMethod.DiffieHellmanGroup14Sha1, KeyExchangeMethod.DiffieHellmanGroupExchangeSha1, KeyExchangeMethod.DiffieHellmanGroupExchangeSha256 };
            cipherAlgorithms = new CipherAlgorithm[] { CipherAlgorithm.Blowfish, CipherAlgorithm.AES128, CipherAlgorithm.AES192, CipherAlgorithm.AES256, CipherAlgorithm.TripleDES, CipherAlgorithm.AES_CTR_128, CipherAlgorithm.AES_CTR_192, CipherAlgorithm.AES_CTR_256 };
            publicKeyAlgorithms = new PublicKeyAlgorithm[] { default(PublicKeyAlgorithm), PublicKeyAlgorithm.RSA };
            compressionAlgorithms = new CompressionAlgorithm[] { default(CompressionAlgorithm), CompressionAlgorithm.Zlib };
            macAlgorithms = new MACAlgorithm[] { default(MACAlgorithm), MACAlgorithm.HMAC_MD5, MACAlgorithm.HMAC_SHA1_96, MACAlgorithm.HMAC_MD5_96, MACAlgorithm.HMAC_SHA2_256, MACAlgorithm.HMAC_SHA2_512 };
            initialWindowSize = ((1024 * 1024) - 1);
            maxPacketSize = 65535;
            enablePty = true;
            // This second assignment replaces the -1 set at the start and leaves timeout at 0.
            // Because the field is written directly, the Timeout setter's mapping of non-positive
            // values to -1 does not apply.
            timeout = 0;
            autoReconnect = true;
            sendInitialWindowAdjust = true;
        }
        
        /// <summary>
        /// Starts from the constructor's defaults and overwrites them with this instance's fields
        /// through an object initializer. Because randomGenerator is not in the list, the clone
        /// keeps its own new generator. The arrays, the session identifier and the strings are
        /// shared with the original rather than duplicated.
        /// </summary>
        public object Clone()
        {
            return new SshSettings() 
            {
                authenticationType=authenticationType,
                keyExchangeMethods=keyExchangeMethods,
                cipherAlgorithms=cipherAlgorithms,
                terminalRows=terminalRows,
                publicKeyAlgorithms=publicKeyAlgorithms,
                compressionAlgorithms=compressionAlgorithms,
                macAlgorithms=macAlgorithms,
                sessionName=sessionName,
                sessionIdentifier=sessionIdentifier,
                keyVerification=keyVerification,
                maxPacketSize=maxPacketSize,
                password=password,
                passphrase=passphrase,
                terminalType=terminalType,
                userName=userName,
                terminalColumns=terminalColumns,
                initialWindowSize=initialWindowSize,
                enablePty=enablePty,
                timeout=timeout,
                autoReconnect = autoReconnect,
                sendInitialWindowAdjust=sendInitialWindowAdjust,
                windowAdjustSize=windowAdjustSize,
                keepAliveInterval=keepAliveInterval
            };
        }
    }
}
