/*
 * Acts as the server-side callback object for a BouncyCastle TLS protocol and takes all of its
 * policy from a Mentalis-style server context: protocol versions, allowed cipher suites, the RSA
 * certificate and key, session resumption flags and mutual authentication. The protocol calls
 * these overrides during the handshake. GetCredentials chooses a signer or a decryptor builder
 * from the negotiated version and key exchange, and both builders convert the configured chain
 * through ConvertCertificate. One RNG instance supplies session IDs and TLS 1.3 certificate
 * request contexts, and Dispose releases it. NotifyHandshakeComplete stores the resumable session,
 * which GetSessionToResume later finds by ID, and sets the flag that changes the request context
 * GetCertificateRequest builds.
 */
using System;
using System.Collections.Generic;
using EnterpriseDT.BouncyCastle.Crypto;
using EnterpriseDT.BouncyCastle.Crypto.Parameters;
using EnterpriseDT.BouncyCastle.Tls;
using EnterpriseDT.BouncyCastle.Tls.Crypto;
using EnterpriseDT.BouncyCastle.Tls.Crypto.Impl.BC;
using EnterpriseDT.Mentalis.Security.Ssl;
using EnterpriseDT.Mentalis.Security.Ssl.Shared;
using EnterpriseDT.Util.Debug;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using EnterpriseDT.BouncyCastle.Asn1.X509;
using EnterpriseDT.BouncyCastle.Security;
using EnterpriseDT.Mentalis.Security.Certificates;
using System.Reflection;
using EnterpriseDT.BouncyCastle.Asn1;

namespace TlsServerBridge
{
    /// <summary>
    /// Implements the server side of the TLS protocol
    /// </summary>
    internal class MentalisTlsServer : AbstractTlsServer, IDisposable
    {
        // ==========================================
        // Fields
        // ==========================================

        private static Logger log = Logger.GetLogger("NorremexTlsServer");
        /// <summary>
        /// Supplies security options, host name, certificate validator and connection state;
        /// options are read from it again on every call rather than copied here.
        /// </summary>
        private readonly SslHostContext.SslServerContext serverContext;
        private readonly BcTlsCrypto crypto;
        /// <summary>
        /// Owned by this instance and released in Dispose; it is the source of session IDs and
        /// post-handshake certificate request contexts.
        /// </summary>
        private readonly RNGCryptoServiceProvider random;
        /// <summary>
        /// Holds the context from the latest TLS 1.3 certificate request: empty during the
        /// handshake, 32 random bytes after it.
        /// </summary>
        private byte[] certificateRequestContext;
        /// <summary>
        /// Set by NotifyHandshakeComplete and never cleared, so once true every later TLS 1.3
        /// certificate request gets a random context.
        /// </summary>
        private bool handshakeCompleted;

        /// <summary>
        /// Ordered with TLS 1.3 suites first, then ECDHE_RSA, DHE_RSA and plain RSA key exchange,
        /// so each entry authenticates with an RSA certificate, the only kind of credential this
        /// class builds.
        /// </summary>
        private static readonly int[] defaultCipherSuites = {
            CipherSuite.TLS_CHACHA20_POLY1305_SHA256,
            CipherSuite.TLS_AES_256_GCM_SHA384,
            CipherSuite.TLS_AES_128_GCM_SHA256,
            CipherSuite.TLS_ECDHE_RSA_WITH_CHACHA20_POLY1305_SHA256,
            CipherSuite.TLS_ECDHE_RSA_WITH_AES_256_GCM_SHA384,
            CipherSuite.TLS_ECDHE_RSA_WITH_AES_128_GCM_SHA256,
            CipherSuite.TLS_ECDHE_RSA_WITH_AES_256_CBC_SHA384,
            CipherSuite.TLS_ECDHE_RSA_WITH_AES_128_CBC_SHA256,
            CipherSuite.TLS_ECDHE_RSA_WITH_AES_256_CBC_SHA,
            CipherSuite.TLS_ECDHE_RSA_WITH_AES_128_CBC_SHA,
            CipherSuite.TLS_DHE_RSA_WITH_CHACHA20_POLY1305_SHA256,
            CipherSuite.TLS_DHE_RSA_WITH_AES_256_GCM_SHA384,
            CipherSuite.TLS_DHE_RSA_WITH_AES_128_GCM_SHA256,
            CipherSuite.TLS_DHE_RSA_WITH_AES_256_CBC_SHA256,
            CipherSuite.TLS_DHE_RSA_WITH_AES_128_CBC_SHA256,
            CipherSuite.TLS_DHE_RSA_WITH_AES_256_CBC_SHA,
            CipherSuite.TLS_DHE_RSA_WITH_AES_128_CBC_SHA,
            CipherSuite.TLS_RSA_WITH_AES_256_GCM_SHA384,
            CipherSuite.TLS_RSA_WITH_AES_128_GCM_SHA256,
            CipherSuite.TLS_RSA_WITH_AES_256_CBC_SHA256,
            CipherSuite.TLS_RSA_WITH_AES_128_CBC_SHA256,
            CipherSuite.TLS_RSA_WITH_AES_256_CBC_SHA,
            CipherSuite.TLS_RSA_WITH_AES_128_CBC_SHA
        };

        // ==========================================
        // Static Constructor
        // ==========================================

        static MentalisTlsServer()
        {
            // Reflection reaches a non-public static table in X509Name that maps attribute OIDs to
            // short names and registers "s" for the ST attribute. This runs once, before the type
            // is first used.
            try
            {
                Type type = typeof(X509Name);
                FieldInfo fieldInfo = type.GetField("DefaultSymbolsInternal", BindingFlags.Static | BindingFlags.NonPublic);
                IDictionary<DerObjectIdentifier, string> dict = (IDictionary<DerObjectIdentifier, string>)fieldInfo.GetValue(null);
                dict.Add(X509Name.ST, "s");
            }
            catch (Exception ex)
            {
                // Reached if the field is missing or has another type, or if Add throws because ST
                // already has an entry; the server still works, only without this mapping.
                log.Debug("Couldn't add support for the the 's' attribute to X509Name.", ex);
            }
        }

        // ==========================================
        // Dispose
        // ==========================================

        public void Dispose()
        {
            // After this, GetNewSessionID and post-handshake TLS 1.3 certificate requests can no
            // longer draw random bytes.
            random.Dispose();
        }

        // ==========================================
        // Constructor
        // ==========================================

        public MentalisTlsServer(SslHostContext.SslServerContext context, BcTlsCrypto tlsCrypto)
            : base(tlsCrypto)
        {
            serverContext = context;
            crypto = tlsCrypto;
            random = new RNGCryptoServiceProvider();
        }

        // ==========================================
        // Protocol Negotiation
        // ==========================================

        protected override ProtocolVersion[] GetSupportedVersions()
        {
            // Protocol is a flags value, and each set bit adds one version in ascending order; for
            // example Tls12|Tls13 gives [TLSv12, TLSv13]. With no matching bit the result is an
            // empty array.
            SecureProtocol p = serverContext.GetSecurityOptions().Protocol;
            IList<ProtocolVersion> versions = new List<ProtocolVersion>();

            if ((p & SecureProtocol.Tls1) != 0)
                versions.Add(ProtocolVersion.TLSv10);
            if ((p & SecureProtocol.Tls11) != 0)
                versions.Add(ProtocolVersion.TLSv11);
            if ((p & SecureProtocol.Tls12) != 0)
                versions.Add(ProtocolVersion.TLSv12);
            if ((p & SecureProtocol.Tls13) != 0)
                versions.Add(ProtocolVersion.TLSv13);

            ProtocolVersion[] arr = new ProtocolVersion[versions.Count];
            versions.CopyTo(arr, 0);
            LogSupportedVersions(arr);

            return arr;
        }

        private void LogSupportedVersions(ProtocolVersion[] versions)
        {
            // The separator goes only between entries, so two versions produce one ", " and no
            // trailing comma.
            System.Text.StringBuilder builder = new System.Text.StringBuilder("Supported server versions: ");
            for (int i = 0; i < versions.Length; i++)
            {
                builder.Append(versions[i].ToString());
                if (i + 1 < versions.Length)
                {
                    builder.Append(", ");
                }
            }
            log.Debug(builder.ToString());
        }

        protected override int[] GetSupportedCipherSuites()
        {
            int[] cipherSuites = CryptoUtilities.CipherSuiteMapper.ToCipherSuites(serverContext.GetSecurityOptions().GetAllowedAlgorithms());

            log.Debug("Server cipher suites: {0}", DiagnosticsFormatting.CipherSuiteFormatter.Format(cipherSuites));

            return TlsUtilities.GetSupportedCipherSuites(Crypto, cipherSuites);
        }

        public override ProtocolVersion GetServerVersion()
        {
            // The base class picks the version. The null-conditional keeps the log line from
            // throwing if it returns null.
            ProtocolVersion v = base.GetServerVersion();
            log.Debug("TLS server negotiated " + v?.ToString());
            return v;
        }

        // ==========================================
        // Authentication/Encryption
        // ==========================================

        /// <summary>
        /// Returns the certificate we will use for authentication (for TLS 1.2)
        /// </summary>
        protected TlsCredentialedSigner GetDheDssCredentials()
        {
            // Raising an internal_error alert aborts the handshake, so a DHE_DSS suite can never
            // complete with this server.
            log.Error("DHE_DSS certificates not supported");
            throw new TlsFatalAlert(AlertDescription.internal_error);
        }

        /// <summary>
        /// Returns the certificate we will use for authentication (for TLS 1.2)
        /// </summary>
        protected TlsCredentialedSigner GetEcdheEcdsaCredentials()
        {
            // Same as DHE_DSS: an ECDHE_ECDSA suite ends the handshake with internal_error.
            log.Error("ECDHE_ECDSA certificates not supported");
            throw new TlsFatalAlert(AlertDescription.internal_error);
        }

        /// <summary>Convert our certificate to BouncyCastle format</summary>
        private Certificate ConvertCertificate(CertificateModel.CertificateChainElement certificate)
        {
            // Wraps each certificate of the configured chain, in chain order, around its raw DER
            // bytes, and attaches no per-entry extensions (null).
            var certificates = certificate.GetChain().GetCertificates();
            CertificateEntry[] bouncyCastleCertificates = new CertificateEntry[certificates.Length];
            for (int i = 0; i < certificates.Length; i++)
            {
                var item = new BcTlsCertificate(crypto, certificates[i].GetRawCertData());
                bouncyCastleCertificates[i] = new CertificateEntry(item, null);
            }
            // A TLS 1.3 Certificate message carries a request context, which is empty for the
            // server's own certificate. Earlier versions take null because their message has no
            // such field.
            return new Certificate((TlsUtilities.IsTlsV13(m_context) ? TlsUtilities.EmptyBytes : null), bouncyCastleCertificates);
        }

        /// <summary>
        /// Returns the RSA certificate we will use for authentication (for RSA)
        /// </summary>
        protected TlsCredentialedDecryptor GetRsaDecryptorCredentials()
        {
            // Used for static RSA key exchange, where the client encrypts the premaster secret
            // with the certificate's public key and the server decrypts it with this private key.
            CertificateModel.CertificateChainElement ourCert = serverContext.GetSecurityOptions().Certificate;

            Certificate c = ConvertCertificate(ourCert);

            // Create RSAKeyParameters (which are also AsymmetricKeyParameters) using BC classes
            if (ourCert.HasPrivateKey())
            {
                // Converts the .NET RSA private key into a BouncyCastle key pair. Only the private
                // half is passed on, because the public key already travels in the certificate.
                AsymmetricCipherKeyPair keyPair = DotNetUtilities.GetRsaKeyPair(ourCert.GetPrivateKey());
                return new BcDefaultTlsCredentialedDecryptor(crypto, c, keyPair.Private);
            }
            else
                throw new TlsFatalAlert(AlertDescription.bad_certificate);
        }

        /// <summary>
        /// Returns the signing certificate we will use for authentication (for TLS 1.3)
        /// </summary>
        protected TlsCredentialedSigner GetSignerCredentials()
        {
            // ClientSigAlgs comes from the client's signature_algorithms extension. The loop takes
            // the first acceptable entry in the client's order; null means the client sent none.
            IList<SignatureAndHashAlgorithm> signatureAlgorithms = m_context.SecurityParameters.ClientSigAlgs;
            SignatureAndHashAlgorithm signatureAndHashAlgorithm = null;

            if (signatureAlgorithms != null)
            {
                foreach (SignatureAndHashAlgorithm signatureAlgorithm in signatureAlgorithms)
                {
                    if (TlsUtilities.IsTlsV13(m_context))
                    {
                        // TLS 1.3 accepts only RSA-PSS with rsaEncryption keys, codes
                        // rsa_pss_rsae_sha256 through rsa_pss_rsae_sha512. PKCS#1 v1.5 "rsa"
                        // entries are skipped, and this branch always continues or breaks before
                        // the check below.
                        if (signatureAlgorithm.Signature < SignatureAlgorithm.rsa_pss_rsae_sha256
                            || signatureAlgorithm.Signature > SignatureAlgorithm.rsa_pss_rsae_sha512)
                        {
                            continue;
                        }

                        signatureAndHashAlgorithm = signatureAlgorithm;
                        break;
                    }

                    // Below TLS 1.3, the first entry whose signature is rsa is chosen, whatever
                    // its hash.
                    if (signatureAlgorithm.Signature == SignatureAlgorithm.rsa)
                    {
                        signatureAndHashAlgorithm = signatureAlgorithm;
                        break;
                    }
                }
            }

            // TLS 1.3 falls back to rsa_pss_rsae_sha256 when the list is absent or has no PSS
            // entry. Below 1.3 the value can stay null and is passed on as null.
            if (signatureAndHashAlgorithm == null && TlsUtilities.IsTlsV13(m_context))
                signatureAndHashAlgorithm = SignatureAndHashAlgorithm.rsa_pss_rsae_sha256;

            // Get our certificate, convert it to BouncyCastle format
            CertificateModel.CertificateChainElement ourCert = serverContext.GetSecurityOptions().Certificate;
            Certificate c = ConvertCertificate(ourCert);

            // Create RSAKeyParameters (which are also AsymmetricKeyParameters) using BC classes
            if (ourCert.HasPrivateKey())
            {
                // Binds the signer to this connection's context, so it signs with the negotiated
                // parameters.
                TlsCryptoParameters cryptoParams = new TlsCryptoParameters(m_context);
                AsymmetricCipherKeyPair keyPair = DotNetUtilities.GetRsaKeyPair(ourCert.GetPrivateKey());
                return new BcDefaultTlsCredentialedSigner(cryptoParams, crypto, keyPair.Private, c, signatureAndHashAlgorithm);
            }
            else
                throw new TlsFatalAlert(AlertDescription.bad_certificate);
        }

        public override TlsCredentials GetCredentials()
        {
            // In TLS 1.3 the key exchange is not part of the cipher suite, so the switch below
            // does not apply and a signer is always returned.
            if (TlsUtilities.IsTlsV13(m_context))
            {
                return GetSignerCredentials();
            }
            switch (m_context.SecurityParameters.KeyExchangeAlgorithm)
            {
                case KeyExchangeAlgorithm.DHE_DSS: return GetDheDssCredentials();
                // NULL and anonymous key exchanges send no server certificate, and null tells the
                // protocol there are no credentials.
                case KeyExchangeAlgorithm.NULL:
                case KeyExchangeAlgorithm.DH_anon:
                case KeyExchangeAlgorithm.ECDH_anon:
                    return null;
                case KeyExchangeAlgorithm.ECDHE_ECDSA: return GetEcdheEcdsaCredentials();
                // Ephemeral DH and ECDH parameters are signed with the RSA key, while plain RSA
                // decrypts the premaster secret instead.
                case KeyExchangeAlgorithm.ECDHE_RSA:
                case KeyExchangeAlgorithm.DHE_RSA: return GetSignerCredentials();
                case KeyExchangeAlgorithm.RSA: return GetRsaDecryptorCredentials();
                default: throw new TlsFatalAlert(AlertDescription.internal_error);
            }
        }

        // ==========================================
        // Session Handling
        // ==========================================

        public override TlsSession GetSessionToResume(byte[] sessionID)
        {
            // Resumption is attempted unless the DisableSessionResumption flag is set. A missing
            // ID or a flag set to disable gives null, which makes the handshake a full one.
            if ((serverContext.GetSecurityOptions().GetFlags() & SecurityFlags.DisableSessionResumption) == 0)
            {
                SessionStorage.CachedSession session = serverContext.GetSecurityOptions().GetSessionStorage().FindSession(sessionID);
                if (session != null)
                {
                    log.Debug("Resuming session based on session ID");
                    return session.GetTlsSession();
                }
            }
            return null;
        }

        /// <summary>
        /// Compares lengths first, then byte by byte, and returns at the first difference; {1,2}
        /// against {1,3} gives false at index 1. A null argument throws NullReferenceException.
        /// </summary>
        private static bool AreEqual(byte[] first, byte[] second)
        {
            if (first.Length != second.Length)
                return false;
            for (int i = 0; i < first.Length; i++)
            {
                if (first[i] != second[i])
                    return false;
            }
            return true;
        }

        public override byte[] GetNewSessionID()
        {
            // 32 bytes is the maximum session ID length in TLS 1.2 and earlier.
            byte[] rawid = new byte[32];
            random.GetBytes(rawid);
            return rawid;
        }

        public override NewSessionTicket GetNewSessionTicket()
        {
            log.Debug("GetNewSessionTicket()");

            if (TlsUtilities.IsTlsV13(m_context))
            {
                // Only TLS 1.3 with a resumable session gets a real ticket: a 7200-second
                // lifetime, with the session ID used as the ticket value.
                if (m_context.ResumableSession != null)
                {
                    log.Debug("Generating TLS 1.3 session ticket");

                    return new NewSessionTicket(
                        7200, // seconds
                        m_context.ResumableSession.SessionID);
                }
            }

            // Every other case gets a zero lifetime and an empty ticket.
            return new NewSessionTicket(0L, TlsUtilities.EmptyBytes);
        }

        // ==========================================
        // Notification Methods
        // ==========================================

        public override void NotifyClientVersion(ProtocolVersion clientVersion)
        {
            log.Debug("Client version: {0}", clientVersion.ToString());
        }

        public override void NotifyOfferedCipherSuites(int[] offeredCipherSuites)
        {
            // The base call runs first so the base class records the offered suites before they
            // are logged.
            base.NotifyOfferedCipherSuites(offeredCipherSuites);
            log.Debug("Offered client cipher suites: {0}", DiagnosticsFormatting.CipherSuiteFormatter.Format(offeredCipherSuites));
        }

        public override void NotifyHandshakeComplete()
        {
            // The base call runs before anything here, so the base class completes its bookkeeping
            // even if the session store or the callback below throws.
            base.NotifyHandshakeComplete();

            // makes CertificateRequest.CertificateRequestContext valid as of TLS 1.3
            handshakeCompleted = true;

            // Wraps the single selected suite in an array so the same formatter used for lists can
            // print it.
            int[] cipherSuites = { m_selectedCipherSuite };
            log.Debug("Handshake complete. Selected cipher suite: {0}", DiagnosticsFormatting.CipherSuiteFormatter.Format(cipherSuites));

            // Save the session, if available and enabled
            if (m_context.ResumableSession != null)
            {
                string hostName = serverContext.GetHostName();
                // The session is cached together with the context's host name in the shared
                // session storage, where GetSessionToResume later finds it by session ID.
                SessionStorage.CachedSession cacheEntry = new SessionStorage.CachedSession(m_context.ResumableSession, hostName);
                serverContext.GetSecurityOptions().GetSessionStorage().AddSession(cacheEntry);

                // The label tells only TLS 1.3 apart from the rest, so 1.0 and 1.1 sessions are
                // also logged as "TLS 1.2".
                if (m_context.ServerVersion.Equals(ProtocolVersion.TLSv13))
                    log.Debug("Saved TLS 1.3 session for resumption");
                else
                    log.Debug("Saved TLS 1.2 session for resumption");
            }
            // The callback runs after the session is stored and receives (true, null) to report
            // success.
            if (serverContext.GetSecurityOptions().GetHandshakeCallback() != null)
                serverContext.GetSecurityOptions().GetHandshakeCallback()(true, null);
        }

        public override CertificateRequest GetCertificateRequest()
        {
            // Don't bother requesting a certificate if they're not looking for one
            log.Debug("GetCertificateRequest()");
            // Without the MutualAuthentication flag this returns null, and no client certificate
            // is requested.
            if ((serverContext.GetSecurityOptions().GetFlags() & SecurityFlags.MutualAuthentication) != 0)
            {
                // Make this CertificateRequest that are compatible with the specified 
                // list of CertificateTypes
                short[] clientCertificateTypes = { ClientCertificateType.rsa_sign };

                IList<SignatureAndHashAlgorithm> sigAndHashAlgorithms = null;

                // When the negotiated version allows signature_algorithms, the library defaults
                // for this context are used. Otherwise the list stays null.
                if (TlsUtilities.IsSignatureAlgorithmsExtensionAllowed(m_context.ServerVersion) && sigAndHashAlgorithms == null)
                {
                    sigAndHashAlgorithms = TlsUtilities.GetDefaultSupportedSignatureAlgorithms(m_context);
                }

                IList<X509Name> certificateAuthorities = new List<X509Name>();

                // The CA list holds the subject of each LocalMachine Root certificate whose key
                // usage includes keyCertSign. Certificates without a key usage extension are left
                // out, and OpenExistingOnly throws if the store does not exist.
                using (X509Store x509Store = new X509Store(StoreName.Root, StoreLocation.LocalMachine))
                {
                    x509Store.Open(OpenFlags.OpenExistingOnly);

                    foreach (var cert in x509Store.Certificates)
                    {
                        foreach (var extension in cert.Extensions)
                        {
                            if (extension is X509KeyUsageExtension keyUsageExtension && (keyUsageExtension.KeyUsages & X509KeyUsageFlags.KeyCertSign) != 0)
                            {
                                certificateAuthorities.Add(new X509Name(cert.SubjectName.Name));
                                // Stops after the first matching extension, so each certificate
                                // adds its subject at most once.
                                break;
                            }
                        }
                    }
                }

                if (TlsUtilities.IsTlsV13(m_context))
                {
                    // A request during the handshake must have an empty context. A post-handshake
                    // request gets 32 random bytes so the client's reply can be matched to it.
                    if (handshakeCompleted)
                    {
                        certificateRequestContext = new byte[32];
                        random.GetBytes(certificateRequestContext);
                    }
                    else
                    {
                        certificateRequestContext = TlsUtilities.EmptyBytes;
                    }

                    IList<SignatureAndHashAlgorithm> certificateSignAlgorithms = null; // default for now

                    // In TLS 1.3 the certificate types list is gone; the algorithms and
                    // authorities travel as extensions of this message.
                    return new CertificateRequest(certificateRequestContext, sigAndHashAlgorithms, certificateSignAlgorithms, certificateAuthorities);
                }

                return new CertificateRequest(clientCertificateTypes, sigAndHashAlgorithms, certificateAuthorities);
            }

            return null;
        }

        public override void NotifySecureRenegotiation(bool p)
        {
            // Acts only when the client did not signal secure renegotiation. TLS 1.3 hands the
            // decision to the base class, while older versions log a warning and continue.
            if (p == false)
            {
                if (TlsUtilities.IsTlsV13(m_context))
                {
                    base.NotifySecureRenegotiation(p);
                    return;
                }

                log.Warn("Secure renegotiation not enabled");
            }
        }

        public override void NotifyAlertReceived(short level, short desc)
        {
            log.Debug("NotifyAlertReceived(level={0},desc={1})", level, desc);
            // A close_notify marks the server context as disconnected; every other alert is only
            // logged.
            if (desc == AlertDescription.close_notify)
            {
                serverContext.SetConnected(false);
            }
        }

        public override bool RequiresCloseNotify()
        {
            // TLS 1.3 doesn't have "advisory" warning alerts anymore; close_notify is now mandatory.
            return true;
        }

        public override void NotifyClientCertificate(Certificate clientCertificate)
        {
            log.Debug("NotifyClientCertificate");

            try
            {
                // An empty client chain ends the handshake with certificate_required.
                if (clientCertificate.Length == 0)
                {
                    log.Error("No client certificate supplied");
                    throw new TlsFatalAlert(AlertDescription.certificate_required);
                }

                // Only the leaf certificate at index 0 is converted; it is then checked with the
                // context's validator and security options.
                CertificateModel.CertificateChainElement theirCert = CertificateModel.CertificateChainElement.FromEncoded(clientCertificate.GetCertificateAt(0).GetEncoded());
                CertificateValidation.CertificateValidator validator = new CertificateValidation.CertificateValidator(theirCert, null);

                validator.Validate(theirCert, serverContext.GetCertificateValidator(), serverContext.GetSecurityOptions(), true);

                log.Info("Client certificate verified successfully");
            }
            catch (CertificateException cEx)
            {
                log.Error("Client certificate validation failed: {0}", cEx, cEx.Message);
                throw new TlsFatalAlert(AlertDescription.bad_certificate);
            }
            catch (SslHandshakeException sslEx)
            {
                log.Error("Client certificate validation failed: {0}", sslEx, sslEx.Message);
                throw new TlsFatalAlert(AlertDescription.bad_certificate);
            }
        }

        public override int GetMaxHandshakeMessageSize()
        {
            // Sets 65536 bytes (64 KiB) as the largest single handshake message accepted, which
            // also limits the size of a client's certificate chain.
            return 65536;
        }
    }
}
