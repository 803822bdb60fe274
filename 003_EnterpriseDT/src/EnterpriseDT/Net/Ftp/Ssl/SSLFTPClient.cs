using System;
using System.Collections.Generic;
using System.ComponentModel;

using Tls.Validation;
using SslFtpClient;

using SecureProtocol = EnterpriseDT.Mentalis.Security.Ssl.SecureProtocol;
using SecurityFlags = EnterpriseDT.Mentalis.Security.Ssl.SecurityFlags;
using ConnectionEnd = EnterpriseDT.Mentalis.Security.Ssl.ConnectionEnd;
using SslAlgorithms = EnterpriseDT.Mentalis.Security.Ssl.SslAlgorithms;

namespace EnterpriseDT.Net.Ftp.Ssl
{
	/// <summary>
	/// Provides FTP over SSL and TLS (FTPS), supporting both implicit and explicit modes.
	/// </summary>
	public class SSLFTPClient : ExFTPClient
	{
		private const char PRIVATE_PROTECTION = 'P';
		private const char CLEAR_PROTECTION = 'C';
		private const string TLS = "TLS";
		private const string SSL = "SSL";
		private SslSettings sslSettings;
		private bool isImplicitFTPS = false;
		private bool useSessionResumption = true;
		private bool allowCustomDHGroups = false;
		private bool sessionResumptionRequiresEMS = true;
		private bool useClientHelloExtension = true;
		private SecureFTPCompatibilityFlags compatibilityFlags = SecureFTPCompatibilityFlags.Standard;
		private string authProtocol = TLS;
		private EnterpriseDT.Util.Debug.Logger log = EnterpriseDT.Util.Debug.Logger.GetLogger("SSLFTPClient");
		private SSLFTPCertificate clientCertificate;
		private SSLFTPCertificate serverValidationCertificate;
		private ServerValidationHandler validatingServerHandler;
		private SSLFTPSSLVersion minSSLVersion = SSLFTPSSLVersion.TLS11;
		private SSLFTPSSLVersion maxSSLVersion = SSLFTPSSLVersion.DETECT;

        /// <summary>
        /// Creates a new instance of SSLFTPClient
        /// </summary>
        public SSLFTPClient()
			: base()
		{
            // Create this context and give it sensible
            // defaults...
			sslSettings = new SslSettings(
				SecureProtocol.None);

			sslSettings.SetConnectionEnd(
				ConnectionEnd.Client);

			// Left null so that the first RemoteHost assignment supplies the expected name.
			sslSettings.SetCommonName(
				null);

            sslSettings.SetEnabled(
                true);

            // This is the default cipher set. CipherSuites replaces the whole set rather than
            // adding to it.
            sslSettings.SetAllowedAlgorithms(
                SslAlgorithms.ECDHE_ECDSA_AES128_GCM_SHA256 |
                SslAlgorithms.ECDHE_ECDSA_CHACHA20_POLY1305 |
                SslAlgorithms.ECDHE_ECDSA_AES256_GCM_SHA384 |
                SslAlgorithms.ECDHE_ECDSA_AES128_SHA256 |
                SslAlgorithms.ECDHE_ECDSA_AES256_SHA384 |
                SslAlgorithms.DHE_RSA_AES_128_SHA |
                SslAlgorithms.DHE_RSA_AES_256_SHA |
                SslAlgorithms.DHE_RSA_AES_128_SHA256 |
                SslAlgorithms.DHE_RSA_AES_256_SHA256 |
                SslAlgorithms.DHE_RSA_AES_128_GCM_SHA256 |
                SslAlgorithms.DHE_RSA_AES_256_GCM_SHA384 |
                SslAlgorithms.ECDHE_RSA_AES_128_GCM_SHA256 |
                SslAlgorithms.ECDHE_RSA_AES_256_GCM_SHA384 |
                SslAlgorithms.TLS_AES_128_GCM_SHA256 |
                SslAlgorithms.TLS_AES_256_GCM_SHA384 |
                SslAlgorithms.TLS_CHACHA20_POLY1305_SHA256);

			// Every certificate check passes through OnValidateCertificate, which forwards it to
			// ValidatingServer handlers.
			sslSettings.SetVerifier(
				new CertificateValidationHandler(
					OnValidateCertificate));
		}

        /// <summary>
        /// Registers a certificate validation callback
        /// </summary>
		public event ServerValidationHandler ValidatingServer
		{
			add
			{
				// This is a lock-free update. If another thread changes the handler between the
				// read and CompareExchange, the returned value differs from orig and the combine
				// is retried against the newer list.
				ServerValidationHandler mine = validatingServerHandler;
				ServerValidationHandler orig;
				do
				{
					orig = mine;
					ServerValidationHandler combined =
						(ServerValidationHandler)System.Delegate.Combine(orig,value);
					mine = System.Threading.Interlocked.CompareExchange<ServerValidationHandler>(
						ref validatingServerHandler,combined,orig);
				}
				while (mine!=orig);
			}
			remove
			{
				// This uses the same retry loop as add. Delegate.Remove with a handler that is not
				// registered returns the list unchanged.
				ServerValidationHandler mine = validatingServerHandler;
				ServerValidationHandler orig;
				do
				{
					orig = mine;
					ServerValidationHandler combined =
						(ServerValidationHandler)System.Delegate.Remove(orig,value);
					mine = System.Threading.Interlocked.CompareExchange<ServerValidationHandler>(
						ref validatingServerHandler,combined,orig);
				}
				while (mine!=orig);
			}
		}
   
        /// <summary>
        /// Gets and sets the FTP remote host 
        /// </summary>
        public override string RemoteHost
        {
            get { return base.RemoteHost; }
            set
            {
                // The host fills the common name while it is unset or still equals the previous
                // host, so an explicit ServerCommonName takes priority. Setting RemoteHost to "a"
                // and then "b" makes the common name "b".
                if (sslSettings.GetCommonName() == null || sslSettings.GetCommonName() == base.RemoteHost)
                {
                    sslSettings.SetCommonName(
                        value);
                }
                base.RemoteHost = value;
            }
        }

        /// <summary>
        /// Opens an FTP connection to the specified host. The CurrentServer can be accessed
        /// from the ValidatingServer callback during execution of the method. If security
        /// protocols are required, they must be set using, for example, the IsImplicitFTPS
        /// property before this method is called.
        /// </summary>
        public override void Connect()
		{
			CheckLicense();

			CheckConnection(
				false);

			if (remoteHost == null)
			{
				throw new SSLFTPException(
					"RemoteHost not set."
					);
			}

			// Only an unset port is replaced, so a port set by the caller is kept in both modes.
			if (controlPort < 0)
			{
				// A negative port means none was chosen. It then becomes 21 for plain or explicit
				// FTPS and 990 for implicit FTPS.
				controlPort = !isImplicitFTPS ? 21 : 990;
			}

			if (log.DebugEnabled)
			{
				log.Debug(
					"Connecting to " + remoteHost + ":" + controlPort);
			}

			// In implicit mode the handshake starts as soon as the socket connects, so the
			// protocol range must be in sslSettings before the control socket is built. In
			// explicit mode it stays None so the control channel starts in clear text until AUTH.
			if (isImplicitFTPS)
			{
				SetSSLProtocol(
					sslSettings,
					minSSLVersion,
					maxSSLVersion);
			}
			else
			{
				sslSettings.Protocol = SecureProtocol.None;
			}

			SslFtpControlSocket control = new SslFtpControlSocket(
				isImplicitFTPS,
				socks,
				ProxySettings,
				sslSettings,
				remoteHost,controlPort,
				timeout,
				compatibilityFlags,
				ControlEncoding,
				logTag);

			control.ForceConnectModeExtensions =
				ForceConnectModeExtensions;

			// The control socket is published before InitializeControl, which works on
			// this.control.
			this.control = control;

			InitializeControl();
        }

        /// <summary>
        /// Logs out the user and shuts down the connection.
        /// </summary>
        public override void Quit()
		{
			try
			{
				base.Quit();
			}
			finally
			{
				// Runs even when base.Quit throws, so the settings never keep a protocol selection
				// after the session.
				sslSettings.Protocol = SecureProtocol.None;
			}
		}

		/// <summary>
		/// Secures the data channels when implicit FTPS is used. Use the overloaded 
		/// versions of this method for explicit FTPS. Before this method can 
		/// be called, the FTP connection to the remote host must first be opened.
		/// </summary>
        /// <exception cref="SSLFTPException">The client is not configured for implicit FTPS</exception>
		public void Auth()
		{
			CheckConnection(
				true);

			if (!IsImplicitFTPS)
			{
				throw new SSLFTPException(
					"This version of Auth() can be used with implicit FTPS only."
					);
			}

			// PBSZ must precede PROT in FTPS, so this order is required.
			Pbsz(0);
			Prot(SSLFTPDataProtectionType.Private);
		}

		/// <summary>
		/// Call this version of Auth() method if explicit FTPS is used. Use Auth() without
		/// parameter if implicit FTPS is to be used.
		/// </summary>
		/// <param name="sslVersion"></param>
		public void Auth(
			SSLFTPSSLVersion sslVersion)
		{
			// Data channels are secured by default with this overload.
			Auth(
				sslVersion,
				true);
		}

		/// <summary>
		/// Must be invoked for explicit secure FTP connections. The current FTP connection 
		/// will be used. This version of the AUTH command will negotiate for a secure 
		/// connection using TLS. If the remote FTP server doesn't accept AUTH TLS, AUTH SSL 
		/// is tried instead.
		/// 
		/// Calling this method will cause the ServerValidationHandler to be called - check the 
		/// certificate returned by the server to ensure it is valid. 
		/// </summary>
		/// <param name="sslVersion"></param>
		/// <param name="secureDataChannels"></param>
		public void Auth(
			SSLFTPSSLVersion sslVersion,
			bool secureDataChannels)
		{
			// The upper limit comes from MaxSSLVersion.
			Auth(
				sslVersion,
				maxSSLVersion,
				secureDataChannels);
		}

		/// <summary>
		/// Must be invoked for explicit secure FTP connections. The current FTP connection 
		/// will be used. This version of the AUTH command will negotiate for a secure 
		/// connection using TLS. If the remote FTP server doesn't accept AUTH TLS, AUTH SSL 
		/// is tried instead.
		/// 
		/// Calling this method will cause the ServerValidationHandler to be called - check the 
		/// certificate returned by the server to ensure it is valid. 
		/// </summary>
		/// <param name="minSsl">The lower limit of the allowed SSL/TLS protocol(s) to support</param>
		/// <param name="maxSsl">The upper limit of the allowed SSL/TLS protocol(s) to support</param>
		/// <param name="secureDataChannels"></param>
        /// <exception cref="SSLFTPException">The client is configured for implicit FTPS</exception>
        public void Auth(
			SSLFTPSSLVersion minSsl,
			SSLFTPSSLVersion maxSsl,
			bool secureDataChannels)
		{
			if (IsImplicitFTPS)
			{
				throw new SSLFTPException(
					"This version of Auth() can be used with explicit FTPS only."
					);
			}

			CheckConnection(
				true);

			// This uses the minSsl argument, not MinSSLVersion. MinSSLVersion reaches an explicit
			// handshake only when a caller passes it in, while implicit Connect always uses the
			// fields.
			SetSSLProtocol(
				sslSettings,
				minSsl,
				maxSsl);

			FTPReply reply = control.SendCommand(
				"AUTH " + authProtocol);

			try
			{
				// Any of 234, 334 or 200 counts as acceptance. Any other reply triggers one retry
				// with AUTH SSL, and a second failure propagates.
				lastValidReply = control.ValidateReply(
					reply,
					new string[] { "234", "334", "200" });
			}
			catch (FTPException ex)
			{
				log.Debug(
					"AUTH " + authProtocol + " failed. Trying SSL (" + ex.Message + ")");

				// The switch to SSL is kept in the field. Later Auth calls on this instance send
				// AUTH SSL first, and neither Connect nor Quit restores TLS.
				authProtocol = SSL;

				reply = control.SendCommand(
					"AUTH " + authProtocol);

				lastValidReply = control.ValidateReply(
					reply,
					new string[] { "234", "334", "200" });
			}

			// The handshake runs on the existing control socket only after the server has accepted
			// AUTH. SetSSLProtocol must run before this point because the handshake reads
			// sslSettings.Protocol.
			GetSslControl().Renegotiate();

			if (secureDataChannels)
			{
				Pbsz(0);
				Prot(SSLFTPDataProtectionType.Private);
			}
		}

		private void SetSSLProtocol(SslSettings settings, SSLFTPSSLVersion minVersion, SSLFTPSSLVersion maxVersion)
		{
			log.Debug(
				"SetSSLProtocol: min=" + minVersion + ", max=" + maxVersion);

			// DETECT as a minimum becomes TLS1 when the maximum reaches TLS1, otherwise it becomes
			// the maximum itself. This resolution happens before the min > max check below.
			if (minVersion == SSLFTPSSLVersion.DETECT)
			{
				if (maxVersion >= SSLFTPSSLVersion.TLS1)
				{
					minVersion = SSLFTPSSLVersion.TLS1;
				}
				else
				{
					minVersion = maxVersion;
				}
			}

			// Without an explicit maximum, TLS12 is the highest protocol offered.
			if (maxVersion == SSLFTPSSLVersion.DETECT)
			{
				// Pick maximum supported...
				maxVersion = SSLFTPSSLVersion.TLS12;
			}

			// This reports an inverted range, for example min TLS12 with max TLS11.
			if (minVersion > maxVersion)
			{
				throw new SSLFTPException(
					"Minimum SSL version {0} cannot be greater than maximum version {1}.",
					minVersion,
					maxVersion);
			}

			SecureProtocol type = SecureProtocol.None;
			// Enum.GetValues returns members sorted by value, so this loop relies on
			// SSLFTPSSLVersion being declared in protocol order. Each member from minVersion up to
			// maxVersion adds its flag, and DETECT is always skipped. With the defaults (min
			// TLS11, max DETECT, so max becomes TLS12) the result is Tls11 | Tls12.
			foreach (SSLFTPSSLVersion version in Enum.GetValues(typeof(SSLFTPSSLVersion)))
			{
				if (version >= minVersion)
				{
					if (version > maxVersion)
					{
						// No need to continue...
						break;
					}

					if (version != SSLFTPSSLVersion.DETECT && version >= minVersion && version <= maxVersion)
					{
						switch (version)
						{
							case SSLFTPSSLVersion.TLS1:
								type |= SecureProtocol.Tls1;
								break;
							case SSLFTPSSLVersion.TLS11:
								type |= SecureProtocol.Tls11;
								break;
							case SSLFTPSSLVersion.TLS12:
								type |= SecureProtocol.Tls12;
								break;
							case SSLFTPSSLVersion.TLS13:
								type |= SecureProtocol.Tls13;
								break;
							// Any member inside the range other than DETECT and these four throws,
							// so a new enum member needs a case here.
							default:
								throw new SSLFTPException(
									"Unrecognized SSL version, {0}.",
									version);
						}
					}
				}
			}

			log.Debug(
				"SetSSLProtocol={0}",
				type);

			settings.Protocol = type;
		}

        /// <summary>
        /// Negotiates with the remote FTP server to return to the unsecured FTP mode after 
        /// having used TLS or SSL. If this method is successful, all subsequent FTP control 
        /// connection commands will be transacted in clear-text.
        /// </summary>
        /// <exception cref="FTPException">The AUTH command must be issued before issuing a CCC command.</exception>
        /// <exception cref="SSLFTPException">The CCC command can be used with explicit FTPS only.</exception>
        public void ClearControlChannel()
		{
			CheckConnection(
				true);

			// The handshake check comes before the implicit-mode check, so an unsecured implicit
			// connection reports the AUTH error.
			if (!GetSslControl().HandshakeComplete())
			{
				throw new FTPException(
					"Must issue \"AUTH\" command before issuing \"CCC\" command.");
			}

			if (IsImplicitFTPS)
			{
				throw new SSLFTPException(
					"The \"CCC\" command can be used with explicit FTPS only."
					);
			}

			((SslFtpControlSocket)control).SetWaitOnShutdown(
				false);

			FTPReply reply = control.SendCommand(
				"CCC");

			string[] replyCodes = new string[] { "234", "200" };

			lastValidReply = control.ValidateReply(
				reply,
				replyCodes);

			((SslFtpControlSocket)control).ShutdownSsl();
		}

        /// <summary>
        /// Sets the data channel security level to clear text or encrypted, depending on the protectionType parameter.
        /// </summary>
		/// <param name="protectionType">Determines if data channels are encrypted with SSL</param>
        /// <exception cref="FTPException">AUTH has not been issued and implicit SSL is not used.</exception>
        public void Prot(SSLFTPDataProtectionType protectionType)
		{
			CheckConnection(
				true);

			if (!GetSslControl().HandshakeComplete())
			{
				throw new FTPException(
					"Must issue \"AUTH\" command or use implicit SSL before issuing \"PBSZ\" command.");
			}

			char protection =
				(protectionType == SSLFTPDataProtectionType.Private) ?
				PRIVATE_PROTECTION :
				CLEAR_PROTECTION;

			FTPReply reply = control.SendCommand(
				"PROT " + protection.ToString());

			string[] replyCodes = new string[] { "200" };

			lastValidReply = control.ValidateReply(
				reply,
				replyCodes);

			// Local data-channel protection changes only after the server returned 200, so client
			// and server stay in step. A failed PROT leaves the previous setting.
			GetSslControl().SecureDataChannel(
				(protectionType == SSLFTPDataProtectionType.Private));
		}

        /// <summary>
        /// Negotiates the buffer size to be used on the data channel. The buffer-size must be 0 to indicate that the buffer size is not limited by the application.
        /// </summary>
        /// <param name="bufferSize">The buffer size of all protected data blocks to be transmitted to the remote host. Must be 0 for SSL and TLS clients.</param>
        /// <exception cref="FTPException">AUTH has not been issued and implicit SSL is not used, or the buffer size is not 0.</exception>
        public void Pbsz(Int32 bufferSize)
		{
			CheckConnection(
				true);

			if (!GetSslControl().HandshakeComplete())
			{
				throw new FTPException(
					"Must issue \"AUTH\" command or use implicit SSL before issuing \"PBSZ\" command.");
			}

			// A non-zero size throws without sending anything to the server.
			if (bufferSize == 0)
			{
				FTPReply reply = control.SendCommand(
					"PBSZ " + bufferSize);

				string[] replyCodes = new string[] { "200", "235" };

				lastValidReply = control.ValidateReply(
					reply,
					replyCodes);
			}
			else
			{
				throw new FTPException(
					"The buffer-size defined by the PBSZ command must be 0."
					);
			}
		}

		/// <summary>
		/// Gets or sets the client's compatibility settings. If this property is changed,
		/// the setting must take effect prior to calling the Connect() method. 
		/// </summary>
		public SecureFTPCompatibilityFlags ServerCompatibility
		{
			get
			{
				return compatibilityFlags;
			}
			set
			{
				CheckConnection(
					false);

				compatibilityFlags = value;
			}
		}

		/// <summary>
		/// If the remote FTP server must authenticate the FTP client, create an SSLFTPCertificate object and pass it to the ClientCertificate property prior to calling the Connect() method.
		/// </summary>
		public SSLFTPCertificate ClientCertificate
		{
			get
			{
				return clientCertificate;
			}
			set
			{
				CheckConnection(
					false);

				clientCertificate = value;
				// A null value clears the client certificate from the settings.
				sslSettings.Certificate = (value != null ? value.GetNativeCertificate() : null);
			}
		}

		/// <summary>
		/// If this property is set, the server's certificate will be compared for a match with the certificate provided here if the remote server has sent a valid certificate.
		/// </summary>
		/// This property need not be set for general operation. Only set this if it is required to validate the certificate against a known certificate.
		public SSLFTPCertificate ServerValidationCertificate
		{
			get
			{
				return serverValidationCertificate;
			}
			set
			{
				CheckConnection(
					false);

				serverValidationCertificate = value;
				// A null value removes the pinned server certificate.
				sslSettings.SetTrustedCertificate(value != null ? value.GetNativeCertificate() : null);
			}
		}

        /// <summary>
        /// The SSL or TLS certificate supplied by the remote FTP server. The Auth() method must be called before this property is populated.  
        /// </summary>
        /// <exception cref="FTPException">Must issue \"AUTH\" command</exception>
        public SSLFTPCertificate ServerCertificate
		{
			get
			{
				CheckConnection(
					true);

				if (!GetSslControl().HandshakeComplete())
				{
					throw new FTPException("Must issue \"AUTH\" command or use implicit SSL before the server certificate may be accessed.");
				}

				return GetSslControl().LocalCertificate();
			}
		}

		/// <summary>
		/// Returns true if the TLS or SSL protocol has been successfully negotiated with the remote FTP server and command/control transactions are occurring in an SSL or TLS secure encrypted socket tunnel.
		/// </summary>
		public Boolean IsControlChannelSecure
		{
			get
			{
				// IsConnected is tested first so that GetSslControl is not used without a
				// connection.
				return (IsConnected && GetSslControl().HandshakeComplete());
			}
		}

		/// <summary>
		/// Set this property to true to force the SSLFTPClient to use connect to the remote FTP server immediately using the TLS or SSL protocols. Set this property to false to use the AUTH command to implement explicit FTPS support.
		/// </summary>
		public Boolean IsImplicitFTPS
		{
			get
			{
				return isImplicitFTPS;
			}
			set
			{
				CheckConnection(
					false);

				isImplicitFTPS = value;
			}
		}
        
        /// <summary>
        /// This feature allows use of custom Diffie-Hellman groups. The default value is false.
        /// </summary>
		public Boolean AllowCustomDHGroups
		{
			get
			{
				return allowCustomDHGroups;
			}
			set
			{
				CheckConnection(
					false);

				allowCustomDHGroups = value;

				// Clearing or setting only this bit leaves the other security flags untouched.
				if (value == false)
				{
					sslSettings.SetFlags(
						sslSettings.GetFlags() & ~SecurityFlags.AllowCustomDHGroups);
				}
				else
				{
					sslSettings.SetFlags(
						sslSettings.GetFlags() | SecurityFlags.AllowCustomDHGroups);
				}
			}
		}

		/// <summary>
		/// This feature allows the standard SSL/TLS session re-negotiation (or session resumption) to reduce the overhead of security negotiations. The default value is true.
		/// </summary>
		public Boolean UseSessionResumption
		{
			get
			{
				return useSessionResumption;
			}
			set
			{
				CheckConnection(
					false);

				useSessionResumption = value;

				// The library flag is inverted, so true clears DisableSessionResumption and false
				// sets it.
				if (value == true)
				{
					sslSettings.SetFlags(
						sslSettings.GetFlags() & ~SecurityFlags.DisableSessionResumption);
				}
				else
				{
					sslSettings.SetFlags(
						sslSettings.GetFlags() | SecurityFlags.DisableSessionResumption);
				}
			}
		}

		/// <summary>
		/// Determines whether session resumption requires the extended master secret. The default value is true.
		/// </summary>
		public Boolean SessionResumptionRequiresExtendedMasterSecret
		{
			get
			{
				return sessionResumptionRequiresEMS;
			}
			set
			{
				CheckConnection(
					false);

				sessionResumptionRequiresEMS = value;

				// The flag is inverted, so requiring the extended master secret means clearing
				// this Disable flag.
				if (value == true)
				{
					sslSettings.SetFlags(
						sslSettings.GetFlags() & ~SecurityFlags.DisableExtendedMasterSecretSessionResumption);
				}
				else
				{
					sslSettings.SetFlags(
						sslSettings.GetFlags() | SecurityFlags.DisableExtendedMasterSecretSessionResumption);
				}
			}
		}

		/// <summary>
		/// Set this property to false to disable client support for SSL/TLS extensions (for legacy server compatibility). The default value is true.
		/// </summary>
		public Boolean UseClientHelloExtension
		{
			get
			{
				return useClientHelloExtension;
			}
			set
			{
				CheckConnection(
					false);

				useClientHelloExtension = value;

				// The flag is inverted, so enabling extensions clears DisableClientHelloExtension.
				if (value == true)
				{
					sslSettings.SetFlags(
						sslSettings.GetFlags() & ~SecurityFlags.DisableClientHelloExtension);
				}
				else
				{
					sslSettings.SetFlags(
						sslSettings.GetFlags() | SecurityFlags.DisableClientHelloExtension);
				}
			}
		}

		/// <summary>
		/// Sets information about verification level that should be performed on the certificate chain.
		/// </summary>
		public SecureFTPServerValidationType ServerValidation
		{
			get
			{
				// Any verification type not listed here reads back as None.
				switch (sslSettings.GetVerificationType())
				{
					case EnterpriseDT.Mentalis.Security.Ssl.CredentialVerification.None:								
						return SecureFTPServerValidationType.None;
					case EnterpriseDT.Mentalis.Security.Ssl.CredentialVerification.Manual:
						return SecureFTPServerValidationType.Callback;
					case EnterpriseDT.Mentalis.Security.Ssl.CredentialVerification.AutoWithoutCName:
						return SecureFTPServerValidationType.AutomaticNoNameCheck;
					case EnterpriseDT.Mentalis.Security.Ssl.CredentialVerification.Auto:
						return SecureFTPServerValidationType.Automatic;
					default:
						return SecureFTPServerValidationType.None;
				}
			}
			set
			{
				switch (value)
				{
					case SecureFTPServerValidationType.None:
						sslSettings.SetVerificationType(EnterpriseDT.Mentalis.Security.Ssl.CredentialVerification.None);
						break;
					case SecureFTPServerValidationType.Callback:
						sslSettings.SetVerificationType(EnterpriseDT.Mentalis.Security.Ssl.CredentialVerification.Manual);
						break;
					case SecureFTPServerValidationType.AutomaticNoNameCheck:
						sslSettings.SetVerificationType(EnterpriseDT.Mentalis.Security.Ssl.CredentialVerification.AutoWithoutCName);
						break;
					case SecureFTPServerValidationType.Automatic:
						sslSettings.SetVerificationType(EnterpriseDT.Mentalis.Security.Ssl.CredentialVerification.Auto);
						break;
					// Values outside the four known types turn verification off.
					default:
						sslSettings.SetVerificationType(EnterpriseDT.Mentalis.Security.Ssl.CredentialVerification.None);
						break;
				}
			}
		}

		/// <summary>
		/// Gets or sets the allowed cipher suite(s). They cannot be changed after a secure connection has been established.
		/// </summary>
		/// <exception cref="FTPException">The allowed cipher-suite(s) cannot be changed after a secure connection has been established.</exception>
		public SSLFTPCipherSuite CipherSuites
		{
			get	
			{
				// SSLFTPCipherSuite and SslAlgorithms are cast both ways, so their flag values
				// must stay identical.
				return (SSLFTPCipherSuite)sslSettings.GetAllowedAlgorithms();
			}
			set
			{
				// Before Connect there is no control socket and the cast yields null, so the null
				// test allows changes at that point.
				if (GetSslControl() != null && GetSslControl().HandshakeComplete())
				{
					throw new FTPException(
						"The allowed cipher-suite(s) cannot be changed after a secure connection has been established.");
				}

				sslSettings.SetAllowedAlgorithms(
					(SslAlgorithms)value);
			}
		}

		/// <summary>
		/// Use the minimum SSL version to allow the client to force the minimum version of SSL that must be supported.
		/// </summary>
		[Obsolete("Use MinSSLVersion")]
		public SSLFTPSSLVersion SSLVersion
		{
			get
			{
				return minSSLVersion;
			}
			// Shares its field with MinSSLVersion, so both properties always agree.
			set
			{
				minSSLVersion = value;
			}
		}

		/// <summary>
		/// Use the minimum SSL version to allow the client to force the minimum version of SSL that must be supported.
		/// </summary>
		public SSLFTPSSLVersion MinSSLVersion
		{
			get
			{
				return minSSLVersion;
			}
			// This setter is not guarded by CheckConnection. A new value applies at the next
			// Connect in implicit mode.
			set
			{
				minSSLVersion = value;
			}
		}

		/// <summary>
		/// Use the maximum SSL version to allow the client to allow the maxiumum version of SSL that is supported.
		/// </summary>
		public SSLFTPSSLVersion MaxSSLVersion
		{
			get
			{
				return maxSSLVersion;
			}
			set
			{
				maxSSLVersion = value;
			}
		}

		/// <summary>
		/// Use this to set the server common name (aka host name) that is expected from the server.
		/// </summary>
		public String ServerCommonName
		{
			get
			{
				return sslSettings.GetCommonName();
			}
			set
			{
				sslSettings.SetCommonName(value);
			}
		}

		/// <summary>
		/// Returns an array of certificates from the root certificate store
		/// </summary>
		public SSLFTPCertificate[] RootCertificates
		{
			get
			{
				CertificateStore store = 
					new CertificateStore("ROOT");

				CertificateModel.CertificateChainElement[] certs = store.EnumCertificates();

				// A new array is built on every read. An empty store gives an empty array.
				SSLFTPCertificate[] result = new SSLFTPCertificate[certs.Length];
				for (int x=0; x<result.Length; x++)
				{
					result[x] = new SSLFTPCertificate(certs[x]);
				}

				return result;
			}
		}

		/// <summary>
		/// Fires a ValidatingServer event for the server's certificate chain
		/// </summary>
		private void OnValidateCertificate(
			SslSocket socket, 
			CertificateModel.CertificateChainElement certificate, 
			CertificateValidation.CertificateValidator chain,
			ValidationOutcome policyCheckStatus,
			EnterpriseDT.Mentalis.Security.Certificates.CertificateStatus status)
		{
			// With no handler registered, policyCheckStatus is left as the library set it. With a
			// handler, its IsValid decides the outcome.
			if (validatingServerHandler != null)
			{
				ServerValidationEventArgs args =
					new ServerValidationEventArgs();

				// This cast assumes SSLFTPValidationStatus shares numeric values with
				// CertificateStatus.
				args.SSLValidationStatus = (SSLFTPValidationStatus)status;

				// Each chain element is wrapped into a new array for every validation, in the
				// order GetCertificates returns them.
				args.SSLServerCertificateChain = new SSLFTPCertificate[chain.GetCertificates().Length];
				for (int x=0; x<chain.GetCertificates().Length; x++)
				{
					args.SSLServerCertificateChain[x] = new SSLFTPCertificate(chain.GetCertificates()[x]);
				}

				validatingServerHandler(
					this,
					args);

				policyCheckStatus.SetValid(
					args.IsValid);
			}
		}

		private SslFtpControlSocket GetSslControl()
		{
			return (SslFtpControlSocket)control;
		}

		/// <summary>
		/// Overidden to license instance correctly
		/// </summary>
		internal override void CheckLicense()
		{
			licenseProperties = new EnterpriseDT.Util.License.LicenseProperties(
				owner,
				key);
			EnterpriseDT.Util.License.NorremexProduct[] products = new EnterpriseDT.Util.License.NorremexProduct[1];
			licenseProperties.CheckLicense(
				"SSLFTPClient", products);
		}
	}
}
