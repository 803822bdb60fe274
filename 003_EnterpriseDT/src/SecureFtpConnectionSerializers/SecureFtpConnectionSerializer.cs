/*
 * Extends the FTP connection serializer for secure connections. The ExFTPConnection serializer
 * writes the base statements, and then creation code is appended for the client certificate and
 * for the server validation certificate when each is set. Each certificate becomes an assignment
 * from an SSLFTPCertificate factory call chosen by the extension of its file. The client
 * certificate is also followed by an AssociatePrivateKey call, and errors while appending go to
 * ReportError.
 */
using System;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.CodeDom;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Ssl;
using System.Windows.Forms;
using EnterpriseDT.Net.Ftp.Forms;
using System.Drawing.Design;
namespace SecureFtpConnectionSerializers
{
    [Obsolete("This component is no longer supported.")]
    internal class SecureFtpConnectionSerializer : FtpConnectionSerializers.FtpConnectionSerializer
	{
		public override object Deserialize(IDesignerSerializationManager manager, object  codeObject)
		{
			// Deserializing uses the ExFTPConnection serializer, the same type that Serialize
			// starts from.
			return ((CodeDomSerializer)manager.GetSerializer(typeof(ExFTPConnection), typeof(CodeDomSerializer))).Deserialize(manager, codeObject);
		}
		public override object Serialize(IDesignerSerializationManager manager, object  value)
		{
			object result = ((CodeDomSerializer)manager.GetSerializer(typeof(ExFTPConnection), typeof(CodeDomSerializer))).Serialize(manager, value);
			try
			{
				if (result is CodeStatementCollection)
				{
					CodeStatementCollection statements = (CodeStatementCollection)result;
					SecureFTPConnection connection = (SecureFTPConnection)value;
					CodeExpression target = GetTargetExpression(manager, value);
					// The two certificates are handled independently, so the generated code may
					// hold either one, both or neither.
					if (connection.ClientCertificate != null)
					{
						AddClientCertificate(connection, statements, target);
					}
					if (connection.ServerValidationCertificate != null)
					{
						AddServerValidationCertificate(connection, statements, target);
					}
				}
			}
			catch (Exception ex)
			{
				manager.ReportError(ex);
			}
			return result;
		}
		private void AddClientCertificate(SecureFTPConnection  connection, CodeStatementCollection  statements, CodeExpression  target)
		{
			SSLFTPCertificate certificate = connection.ClientCertificate;
			CodeExpression[] arguments = null;
			string methodName = null;
			// The extension test ignores case: "client.Pfx" becomes CreateFromPFX(file, password),
			// while .CER and .PEM pass only the path.
			if (certificate.CertFile.ToUpper().EndsWith(".CER"))
			{
				methodName = "CreateFromCER";
				arguments = new CodeExpression[] {new CodePrimitiveExpression(certificate.CertFile)};
			}
			else
			{
				if (certificate.CertFile.ToUpper().EndsWith(".PEM"))
				{
					methodName = "CreateFromPEM";
					arguments = new CodeExpression[] {new CodePrimitiveExpression(certificate.CertFile)};
				}
				else
				{
					if (certificate.CertFile.ToUpper().EndsWith(".PFX"))
					{
						methodName = "CreateFromPFX";
						// The PFX password goes into the generated code as a string literal next
						// to the path.
						arguments = new CodeExpression[] {new CodePrimitiveExpression(certificate.CertFile), new CodePrimitiveExpression(certificate.CertFilePassword)};
					}
				}
			}
			CodeMethodInvokeExpression create = new CodeMethodInvokeExpression(new CodeTypeReferenceExpression(typeof(SSLFTPCertificate)), methodName, arguments);
			CodePropertyReferenceExpression property = new CodePropertyReferenceExpression(target, "ClientCertificate");
			statements.Add(new CodeAssignStatement(property, create));
			// AssociatePrivateKey is written for every client certificate, PFX ones included, with
			// KeyFile and KeyFilePassword exactly as they stand.
			arguments = new CodeExpression[] {new CodePrimitiveExpression(certificate.KeyFile), new CodePrimitiveExpression(certificate.KeyFilePassword)};
			statements.Add(new CodeMethodInvokeExpression(property, "AssociatePrivateKey", arguments));
		}
		private void AddServerValidationCertificate(SecureFTPConnection  connection, CodeStatementCollection  statements, CodeExpression  target)
		{
			SSLFTPCertificate certificate = connection.ServerValidationCertificate;
			CodeExpression[] arguments = null;
			string methodName = null;
			if (certificate.CertFile.ToUpper().EndsWith(".CER"))
			{
				methodName = "CreateFromCER";
				arguments = new CodeExpression[] {new CodePrimitiveExpression(certificate.CertFile)};
			}
			else
			{
				if (certificate.CertFile.ToUpper().EndsWith(".PEM"))
				{
					methodName = "CreateFromPEM";
					arguments = new CodeExpression[] {new CodePrimitiveExpression(certificate.CertFile)};
				}
			}
			// Unlike the client certificate, no AssociatePrivateKey call follows; only the
			// creation call and its assignment are written.
			CodeMethodInvokeExpression create = new CodeMethodInvokeExpression(new CodeTypeReferenceExpression(typeof(SSLFTPCertificate)), methodName, arguments);
			CodePropertyReferenceExpression property = new CodePropertyReferenceExpression(target, "ServerValidationCertificate");
			statements.Add(new CodeAssignStatement(property, create));
		}
	}
}
