/*
 * Defines a void delegate type that takes a socket, remote endpoint, certificate chain, policy
 * errors and certificate status.
 */
using App.Sockets;
using EnterpriseDT.Mentalis.Security.Certificates;
using App.Endpoints;
using App.Policies;
using App.Certificates;
namespace App.Tls
{
	internal delegate void CertificateValidationCallback(Socket socket, RemoteEndPoint remote, X509Chain chain, SslPolicyErrors e, CertificateStatus certStat);
}
