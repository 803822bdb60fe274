/*
 * Produces and reads back designer code for a SecureFTPConnection. Both directions delegate to the
 * CodeDom serializer that the manager holds for ExFTPConnection. When that serializer's output is
 * a statement collection, Serialize appends statements that recreate the client certificate and
 * the server validation certificate, each only when the connection has one. All of these
 * statements target the expression that SHBhCrVLBEU returns. Failures in that step are reported to
 * the manager, not thrown.
 */
using System;
using System.CodeDom;
using System.ComponentModel.Design.Serialization;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Ssl;

namespace SecureFtpDesign
{	
	/// <summary>
	/// This component is no longer supported.
	/// </summary>
	[Obsolete("This component is no longer supported.")]
	internal class SecureFtpConnectionSerializer : DesignerSerializerBase
	{
		 
		/// <summary>
		/// Returns the base serializer's result unchanged; nothing certificate-specific is read
		/// here.
		/// </summary>
		public override object Deserialize(IDesignerSerializationManager manager, object codeObject)
		{
			CodeDomSerializer baseSerializer = (CodeDomSerializer)manager.GetSerializer(typeof(ExFTPConnection), typeof(CodeDomSerializer));
			return baseSerializer.Deserialize(manager, codeObject);
		}
		
		public override object Serialize(IDesignerSerializationManager manager, object value)
		{
			CodeDomSerializer baseSerializer = (CodeDomSerializer)manager.GetSerializer(typeof(ExFTPConnection), typeof(CodeDomSerializer));
			object codeObject = baseSerializer.Serialize(manager, value);
			
			try
			{				
				if(codeObject is CodeStatementCollection)
				{
					CodeStatementCollection statements = (CodeStatementCollection)codeObject;
					// A value that is not a SecureFTPConnection throws here, and the catch below
					// reports it.
					SecureFTPConnection connection  = (SecureFTPConnection)value;
																												
					CodeExpression target = SHBhCrVLBEU(manager, value);						
					
					if(connection.ClientCertificate!=null)
					{ 
						WriteClientCertificate(connection, statements, target);					
					}
					
                    if (connection.ServerValidationCertificate != null)
                    {
                        WriteServerValidationCertificate(connection, statements, target);
                    }
				}							
			}	
			catch(Exception ex) 
			{
				// The code object is still returned, holding any statements added before the
				// failure.
				manager.ReportError(ex);
			}
					
			return codeObject;
		}
        
        
        /// <summary>
        /// Emits an assignment of ClientCertificate from a factory chosen by file extension, then
        /// an AssociatePrivateKey call through that property with KeyFile and KeyFilePassword. The
        /// call must come second because it reads the certificate that the assignment sets.
        /// </summary>
        void WriteClientCertificate(SecureFTPConnection connection, CodeStatementCollection statements, CodeExpression target)
        {
			SSLFTPCertificate certificate = connection.ClientCertificate;
			CodeExpression[] arguments = null;
                       
            string factoryMethod = null;
            // ToUpper makes the match case-insensitive: "client.Pfx" becomes "CLIENT.PFX", selects
            // CreateFromPFX and also passes CertFilePassword, while .CER and .PEM pass only the
            // file name. A null CertFile throws here and Serialize reports it.
            if (certificate.CertFile.ToUpper().EndsWith(".CER"))
            {
                factoryMethod = "CreateFromCER";
                arguments = new CodeExpression[] { new CodePrimitiveExpression(certificate.CertFile) };
            }
            else if (certificate.CertFile.ToUpper().EndsWith(".PEM"))
            {
                factoryMethod = "CreateFromPEM";
                arguments = new CodeExpression[] { new CodePrimitiveExpression(certificate.CertFile) };
            }
            else if(certificate.CertFile.ToUpper().EndsWith(".PFX"))
            {			
                factoryMethod = "CreateFromPFX";
                arguments = new  CodeExpression[] { new CodePrimitiveExpression(certificate.CertFile),new CodePrimitiveExpression(certificate.CertFilePassword) };			
            }			
			
			CodeTypeReferenceExpression certificateType  = new  CodeTypeReferenceExpression(typeof(SSLFTPCertificate));
			CodeMethodInvokeExpression createCall  = new CodeMethodInvokeExpression(certificateType,factoryMethod,arguments);
							
			CodePropertyReferenceExpression property = new CodePropertyReferenceExpression(target,"ClientCertificate");
			
			statements.Add(new CodeAssignStatement(property,createCall));
			
			arguments = new CodeExpression[] { new CodePrimitiveExpression(certificate.KeyFile),new CodePrimitiveExpression(certificate.KeyFilePassword)};
			
			// Add wraps this invoke expression in an expression statement; it is emitted whichever
			// factory was chosen.
			statements.Add(new CodeMethodInvokeExpression(property,"AssociatePrivateKey",arguments));
        }
		
		
        /// <summary>
        /// Works like the client writer, but only .CER and .PEM are recognised and there is no
        /// private key step, so it emits a single assignment.
        /// </summary>
        void WriteServerValidationCertificate(SecureFTPConnection connection, CodeStatementCollection statements, CodeExpression target)
        {
			SSLFTPCertificate certificate = connection.ServerValidationCertificate;  
					
			CodeExpression[] arguments = null;
                       
            string factoryMethod = null;
            if (certificate.CertFile.ToUpper().EndsWith(".CER"))
            {
                factoryMethod = "CreateFromCER";
                arguments = new CodeExpression[] { new CodePrimitiveExpression(certificate.CertFile) };
            }
            else if (certificate.CertFile.ToUpper().EndsWith(".PEM"))
            {
                factoryMethod = "CreateFromPEM";
                arguments = new CodeExpression[] { new CodePrimitiveExpression(certificate.CertFile) };
            }			
			
			CodeTypeReferenceExpression certificateType  = new  CodeTypeReferenceExpression(typeof(SSLFTPCertificate));
			CodeMethodInvokeExpression createCall  = new CodeMethodInvokeExpression(certificateType,factoryMethod,arguments);
							
			CodePropertyReferenceExpression property = new CodePropertyReferenceExpression(target,"ServerValidationCertificate");
			
			statements.Add(new CodeAssignStatement(property,createCall));			
        }
	}
}
