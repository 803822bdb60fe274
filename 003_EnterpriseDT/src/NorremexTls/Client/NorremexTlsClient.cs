/*
 * Adapts a BouncyCastle TLS client to settings held by an SslHostContext.SslServerContext, which
 * supplies the offered protocol versions, cipher suites, security flags and a per-host session
 * cache. The TLS engine calls these overrides during the handshake: it asks for versions, suites,
 * authentication and a session or PSK to resume, then reports the server's choices, the end of the
 * handshake, new tickets and alerts. Resumption differs by version: TLS 1.2 and earlier resume a
 * cached TlsSession, while TLS 1.3 turns the cached session parameters into an external PSK. Flags
 * can disable resumption, relax the extended-master-secret requirement, or allow custom DH groups.
 */
using EnterpriseDT.BouncyCastle.Tls;
using EnterpriseDT.BouncyCastle.Tls.Crypto;
using EnterpriseDT.BouncyCastle.Tls.Crypto.Impl.BC;
using System;
using System.Collections.Generic;
using System.Text;
using EnterpriseDT.Mentalis.Security.Ssl;
using EnterpriseDT.Mentalis.Security.Ssl.Shared;
using static EnterpriseDT.Mentalis.Security.Ssl.Shared.NorremexTlsAuthentication;

namespace NorremexTls.Client {
    internal class NorremexTlsClient : AbstractTlsClient {
        /// <summary>
        /// Built once in the constructor from the same context and crypto, and returned unchanged
        /// by GetAuthentication.
        /// </summary>
        private NorremexTlsAuthentication authentication;
        private SslHostContext.SslServerContext serverContext;
        private static EnterpriseDT.Util.Debug.Logger log = EnterpriseDT.Util.Debug.Logger.GetLogger("NorremexTlsClient");

        /// <summary>
        /// Set on each incoming TLS 1.3 ticket.
        /// </summary>
        private NewSessionTicket lastSessionTicket; // Store NewSessionTicket

        protected override int[] GetSupportedCipherSuites() {
            // Gets suites from the context's configuration, maps them through vPtBmgjdpa, and
            // TlsUtilities.GetSupportedCipherSuites then keeps only those the Crypto instance can
            // carry out.
            int[] ciphersuites = CryptoUtilities.CipherSuiteMapper.vPtBmgjdpa(serverContext.j6fmf3vrTe().ESkh27sIti());
            log.Debug("Supported client cipher suites: {0}", DiagnosticsFormatting.CipherSuiteFormatter.lPUT7Wtk94(ciphersuites));
            return TlsUtilities.GetSupportedCipherSuites(Crypto, ciphersuites);
        }

        /// <summary>
        /// Lists versions from newest to oldest. For example, flags Tls12|Tls1 give [TLSv12,
        /// TLSv10]. With no matching flag the array is empty.
        /// </summary>
        protected override ProtocolVersion[] GetSupportedVersions() {
            SecureProtocol selectedProtocol = serverContext.j6fmf3vrTe().Protocol;
            List<ProtocolVersion> versions = new List<ProtocolVersion>();

            if ((selectedProtocol & SecureProtocol.Tls13) != 0)
                versions.Add(ProtocolVersion.TLSv13);
            if ((selectedProtocol & SecureProtocol.Tls12) != 0)
                versions.Add(ProtocolVersion.TLSv12);
            if ((selectedProtocol & SecureProtocol.Tls11) != 0)
                versions.Add(ProtocolVersion.TLSv11);
            if ((selectedProtocol & SecureProtocol.Tls1) != 0)
                versions.Add(ProtocolVersion.TLSv10);

            ProtocolVersion[] result = new ProtocolVersion[versions.Count];
            versions.CopyTo(result, 0);
            LogSupportedVersions(result);
            return result;
        }
        
        /// <summary>
        /// Joins the versions with ", " and adds no separator after the last one.
        /// </summary>
        private void LogSupportedVersions(ProtocolVersion[] versions)
        {
            StringBuilder sb = new StringBuilder("Supported client versions: ");
            for (int i = 0; i < versions.Length; i++)
            {
                sb.Append(versions[i].ToString());
                if (i + 1 < versions.Length)
                    sb.Append(", ");
            }
            log.Debug(sb.ToString());
        }

        public override TlsAuthentication GetAuthentication() {
            return authentication;
        }

        /// <summary>
        /// The context and crypto passed here are shared with the authentication object.
        /// </summary>
        public NorremexTlsClient(SslHostContext.SslServerContext ftpClientImplementation, BcTlsCrypto crypto) : base(crypto) {
            serverContext = ftpClientImplementation;
            authentication = new NorremexTlsAuthentication(ftpClientImplementation, crypto);

        }

        public override void Init(TlsClientContext context) {            
            base.Init(context);
            // Must run after base.Init so that the authentication object gets the context the
            // engine has just set up.
            authentication.SetClientContext(context);
        }

        public override void NotifyAlertReceived(short alertLevel, short alertDescription) {
            log.Debug("NotifyAlertReceived(level={0},desc={1})", alertLevel, alertDescription);
            // Only close_notify reaches kk4mQLCJw4(false). Other alerts are only logged, and base
            // is not called.
            if (alertDescription == AlertDescription.close_notify) {
                serverContext.kk4mQLCJw4(false);
            }
        }

        public override void NotifyServerVersion(ProtocolVersion version) {
            log.Debug("Server version: {0}", version.ToString());
        }

        public override void NotifySelectedCipherSuite(int selectedCipherSuite) {
            log.Debug("Selected cipher suite: {0}", DiagnosticsFormatting.CipherSuiteFormatter.Ur9TImtfOU(selectedCipherSuite));
            base.NotifySelectedCipherSuite(selectedCipherSuite);
        }

        public override void NotifyHandshakeComplete() {
            base.NotifyHandshakeComplete();
            log.Debug("Handshake complete");

            string hostName = serverContext.rSBmodtDAJ();

            // TLS 1.2 and earlier cache m_context.ResumableSession with no null check. TLS 1.3
            // caches only a non-null session and passes true with a -1 lifetime, which
            // NotifyNewSessionTicket later replaces with the ticket's lifetime hint.
            if (m_context.ServerVersion.IsEqualOrEarlierVersionOf(ProtocolVersion.TLSv12)) {
                SessionStorage.CachedSession SessionData = new SessionStorage.CachedSession(m_context.ResumableSession, hostName);
                serverContext.j6fmf3vrTe().afFhJIh50t().rxMhPORcUM(SessionData);
                log.Debug("Cached TLS 1.2 session for hostname: {0}", hostName);
            } else if (m_context.ServerVersion.Equals(ProtocolVersion.TLSv13) && m_context.ResumableSession != null) {
                SessionStorage.CachedSession SessionData = new SessionStorage.CachedSession(m_context.ResumableSession, hostName, true, -1L);
                serverContext.j6fmf3vrTe().afFhJIh50t().rxMhPORcUM(SessionData);
                log.Debug("Cached TLS 1.3 session for hostname: {0}", hostName);
            }
            
            // The callback, if one is set, is invoked with (true, null) after any caching has been
            // done.
            if (serverContext.j6fmf3vrTe().Wth6eNMDVF() != null)
                serverContext.j6fmf3vrTe().Wth6eNMDVF()(true, null);
        }

        /// <summary>
        /// Builds at most one TLS 1.3 resumption PSK from the session cached for this host. Each
        /// missing piece (resumption disabled, no entry, session not resumable, no parameters,
        /// empty identity, no master secret) returns null, so the handshake goes ahead without a
        /// PSK.
        /// </summary>
        public override IList<TlsPskExternal> GetExternalPsks() {
            try {

                if ((serverContext.j6fmf3vrTe().iMxhbM92aT() & SecurityFlags.DisableSessionResumption) != 0)
                    return null;

                string hostname = serverContext.rSBmodtDAJ();
                var sessionData = serverContext.j6fmf3vrTe().afFhJIh50t().GetSessionByHost(hostname);

                if (sessionData == null || sessionData.htisX4BTR1() == null || !sessionData.htisX4BTR1().IsResumable)
                    return null;

                SessionParameters s = sessionData.htisX4BTR1().ExportSessionParameters();

                if (s == null)
                    return null;

                byte[] pskIdentity = s.PskIdentity;
                if (pskIdentity == null || pskIdentity.Length == 0)
                    return null;

                TlsSecret masterSecret = s.MasterSecret;
                if (masterSecret == null)
                    return null;

                // The master secret's raw bytes are extracted and wrapped again by a fresh
                // BcTlsCrypto, so the PSK does not hold the stored TlsSecret object.
                byte[] k = masterSecret.Extract();
                masterSecret = new BcTlsCrypto(new EnterpriseDT.BouncyCastle.Security.SecureRandom()).CreateSecret(k);

                int cipherSuite = TlsUtilities.NbnjK4jt1Ox(s.CipherSuite);
                long ticketAgeAdd = s.TicketAgeAdd;
                long ticketReceivedTimeMs = s.TicketReceivedTimeMs;

                log.Debug("Offering TLS 1.3 resumption PSK for " + hostname);
                TlsResumption.ResumptionPsk resumptionPsk
                    = new TlsResumption.ResumptionPsk(pskIdentity, masterSecret, cipherSuite, ticketAgeAdd, ticketReceivedTimeMs);

                return new List<TlsPskExternal>() { resumptionPsk }; 
            } catch (Exception e) {
                log.Debug("Failed to retrieve resumption PSK: " + e.Message);
                return null;
            }
        }


        public override short[] GetPskKeyExchangeModes() {
            // Offers only psk_dhe_ke, so a resumed TLS 1.3 session still performs an (EC)DHE
            // exchange instead of using the PSK alone.
            return new short[] { PskKeyExchangeMode.psk_dhe_ke };
        }

        public override void NotifyNewSessionTicket(NewSessionTicket newSessionTicket)
        {
            log.Debug("New TLS 1.3 session ticket received");
            this.lastSessionTicket = newSessionTicket;

            // Now update and save the session
            if (m_context.ServerVersion.Equals(ProtocolVersion.TLSv13) && m_context.ResumableSession != null)
            {
                string hostName = serverContext.rSBmodtDAJ();
                SessionStorage.CachedSession SessionData = new SessionStorage.CachedSession(m_context.ResumableSession, hostName, true, newSessionTicket.TicketLifetimeHint);
                serverContext.j6fmf3vrTe().afFhJIh50t().rxMhPORcUM(SessionData);
                log.Debug("Saved session for hostname: {0}", hostName);
            }
        }

        /// <summary>
        /// Returns the cached session without checking IsResumable. The engine's own checks decide
        /// whether it is actually used.
        /// </summary>
        public override TlsSession GetSessionToResume() {

            // A set DisableSessionResumption flag skips the lookup and returns null.
            if ((serverContext.j6fmf3vrTe().iMxhbM92aT() & SecurityFlags.DisableSessionResumption) == 0) {
                string hostName = serverContext.rSBmodtDAJ();
                SessionStorage.CachedSession sessionData = serverContext.j6fmf3vrTe().afFhJIh50t().GetSessionByHost(hostName);
                if (sessionData != null) {
                    log.Debug("Resuming TLS session for hostname: {0}", hostName);
                    return sessionData.htisX4BTR1();
                }
            }

            return null;
        }

        public override bool AllowLegacyResumption() {
            // Uses the same flag as GetSessionToResume and GetExternalPsks.
            if ((serverContext.j6fmf3vrTe().iMxhbM92aT() & EnterpriseDT.Mentalis.Security.Ssl.SecurityFlags.DisableSessionResumption) != 0) {
                log.Debug("Session resumption disabled for TLS 1.2 and lower (not supported for TLS 1.3)");
                return false;
            }
            log.Debug("Session resumption enabled");
            return true;
        }

        public override TlsDHGroupVerifier GetDHGroupVerifier() {
            // Custom groups are allowed only when the flag is set and the negotiated version is
            // TLS 1.2 or earlier. Otherwise the base verifier is used.
            if ((serverContext.j6fmf3vrTe().iMxhbM92aT() & SecurityFlags.AllowCustomDHGroups) != 0 && m_context.ServerVersion.IsEqualOrEarlierVersionOf(ProtocolVersion.TLSv12)) {
                log.Debug("Allowing custom DH groups to be accepted");
                return new CustomDhGroupVerifier();
            }

            return base.GetDHGroupVerifier();
        }

        /// <summary>
        /// Accepts any group whose prime passes the inherited minimum-bit check, without requiring
        /// it to match a known group.
        /// </summary>
        private class CustomDhGroupVerifier : DefaultTlsDHGroupVerifier {
            public override bool Accept(DHGroup dhGroup) {
                return CheckMinimumPrimeBits(dhGroup);
            }
        }

        /// <summary>
        /// Extended master secret is required by default.
        /// DisableExtendedMasterSecretSessionResumption turns the requirement off, but
        /// ShouldUseExtendedMasterSecret still offers it.
        /// </summary>
        public override bool RequiresExtendedMasterSecret() {
            if ((serverContext.j6fmf3vrTe().iMxhbM92aT() & SecurityFlags.DisableExtendedMasterSecretSessionResumption) != 0) {
                log.Debug("Extended master secret not required for TLS 1.2 and lower session resumption");
                return false;
            }
            return true;
        }

        public override bool ShouldUseExtendedMasterSecret() {
            return true;
        }

        public override bool RequiresCloseNotify() {
            return true;
        }

        public override int GetMaxHandshakeMessageSize() {
            // Limit in bytes on a single handshake message from the server.
            return 65536;
        }

        /// <summary>
        /// Returns true only for the three TLS 1.3 AEAD suites listed. The | operators evaluate
        /// every comparison, which does not change the result.
        /// </summary>
        public static bool IsTls13CipherSuite(int cipherSuite) {
            if (cipherSuite == CipherSuite.TLS_AES_128_GCM_SHA256
                | cipherSuite == CipherSuite.TLS_AES_256_GCM_SHA384
                | cipherSuite == CipherSuite.TLS_CHACHA20_POLY1305_SHA256
                )
                return true;
            else
                return false;
        }

    }
}
