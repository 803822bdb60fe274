/*
 * Connects a BouncyCastle TLS client handshake to the host's certificate handling. When the server
 * sends its certificate, the first certificate in the chain is converted to the host's certificate
 * model and verified against the controller's hostname and selected identity. It is then passed to
 * the controller, and any validation error becomes a fatal certificate_unknown alert. When the
 * server asks for client authentication, signing credentials are built from the selected
 * identity's RSA key. SetClientContext must be called before GetClientCredentials, because the
 * credentials read that context's negotiated version.
 */
using System.IO;
using EnterpriseDT.BouncyCastle.Crypto;
using EnterpriseDT.BouncyCastle.Security;
using EnterpriseDT.BouncyCastle.Tls;
using EnterpriseDT.BouncyCastle.Tls.Crypto;
using EnterpriseDT.BouncyCastle.Tls.Crypto.Impl.BC;
using EnterpriseDT.Util.Debug;

namespace EnterpriseDT.Mentalis.Security.Ssl.Shared
{
	/// <summary>
	/// Make the certificate used for client authentication available in TLS v1.2
	/// </summary>
	public class NorremexTlsAuthentication : TlsAuthentication
	{
		private static Logger LOG = Logger.GetLogger("NorremexTlsAuthentication");

		private TlsClientContext context;

		private SslHostContext.SslServerContext controller;

		private BcTlsCrypto crypto;

		internal NorremexTlsAuthentication(SslHostContext.SslServerContext controller, BcTlsCrypto crypto)
		{
			this.controller = controller;
			this.crypto = crypto;
		}

		internal void SetClientContext(TlsClientContext context)
		{
			this.context = context;
		}

		void TlsAuthentication.NotifyServerCertificate(TlsServerCertificate serverCertificate)
		{
			try
            {
				// Only the first certificate of the server's chain is converted and verified here.
				CertificateModel.CertificateChainElement cert = convertCert(serverCertificate.Certificate);

				// Validate the server's certificate chain
				CertificateValidation.CertificateValidator verifier = new CertificateValidation.CertificateValidator(cert, null);
				verifier.Verify(cert, controller.getHostname(), controller.getSelectedIdentity(), true);

				controller.serverCertificateAvailable(cert);
			}
            catch (EnterpriseDT.Mentalis.Security.Certificates.CertificateException ex)
            {
				LOG.Error("Server certificate validation failed: {0}", ex, ex.Message);
				/* Inform peer of authentication failure with TLS alert */
				throw new TlsFatalAlert(AlertDescription.certificate_unknown);
			}
			catch (SslHandshakeException ex)
			{
				LOG.Error("Server certificate validation failed: {0}", ex, ex.Message);
				/* Inform peer of authentication failure with TLS alert */
				throw new TlsFatalAlert(AlertDescription.certificate_unknown);
			}
		}

		private CertificateModel.CertificateChainElement convertCert(Certificate certificate)
		{
			return CertificateModel.CertificateChainElement.FromDER(certificate.GetCertificateAt(0).GetEncoded());
		}

		private Certificate convertCert(CertificateModel.CertificateChainElement cert)
        {
			// The chain offered to the server holds just the selected identity's own certificate,
			// re-encoded from its DER bytes.
			TlsCertificate[] chain = new BcTlsCertificate[] { new BcTlsCertificate(crypto, cert.GetDEREncoded()) };

			return new Certificate(chain);
		}

		public TlsCredentials GetClientCredentials(CertificateRequest certificateRequest)
		{
			// Returning null means the client answers the request without a certificate.
			if (certificateRequest == null || controller.getSelectedIdentity().Certificate == null)
            {
				LOG.Debug("Null certificate or certificate request");
				return null;
			}
			
			if (!controller.getSelectedIdentity().Certificate.HasPrivateKey())
			{
				// Without its private key the certificate cannot be used to sign, so the handshake
				// is aborted instead of sending a certificate.
				throw new IOException("Client certificate missing private key");
			}

			Certificate chain = convertCert(controller.getSelectedIdentity().Certificate);
			if (controller.getSelectedIdentity().Certificate.GetRSAPrivateKey() != null)
            {
				/* RSA certificate */
				AsymmetricCipherKeyPair keyPair = DotNetUtilities.GetRsaKeyPair(controller.getSelectedIdentity().Certificate.GetRSAPrivateKey());
				SignatureAndHashAlgorithm signatureAndHashAlgorithm = null;
				// Only TLS 1.2 gets an explicit SHA-256 with RSA pair; earlier versions pass null.
				if (TlsUtilities.IsTlsV12(context))
                {
					signatureAndHashAlgorithm = new SignatureAndHashAlgorithm(HashAlgorithm.sha256, SignatureAlgorithm.rsa);
                }
				return new BcDefaultTlsCredentialedSigner(new TlsCryptoParameters(context), crypto, keyPair.Private, chain, signatureAndHashAlgorithm);
            }
            else
            {
				// Keys other than RSA fall through to the final null, so no client certificate is
				// offered.
				LOG.Debug("Certificate not signed by RSA");
            }

			return null;
		}

	}
}
