using System;
using System.CodeDom;
using System.Windows.Forms;
using System.ComponentModel.Design.Serialization;
using EnterpriseDT.Util.Socks;
using EnterpriseDT.Net.Ftp.Pro;

namespace EnterpriseDT.Net.Ftp.Pro.Design
{
	/// <summary>
	/// Handles serialization extra properties on ProFTPConnection that
	/// are not handled by the FTPConnectionConverter
	/// </summary>
	/// <include file="FTPDocs.xml" path="//Class[@name='ProFTPConnectionSerializer']/CompletedBy/*" />
	public class ProFTPConnectionSerializer : CodeDomSerializer 
	{
		/// <summary>
		/// Defers to the default CodeDomSerializer to perform its work.
		/// </summary>
		/// <param name="manager">The serialization manager to use.</param>
		/// <param name="codeDomObject">The CodeDomObject to deserialize.</param>
		/// <returns>An object that can be used as a value.</returns>
        public override object Deserialize(IDesignerSerializationManager manager, object codeDomObject)
		{
			// The serializer is looked up for the base type, so the default base serialization
			// runs rather than this serializer again.
			CodeDomSerializer baseSerializer = (CodeDomSerializer) manager.GetSerializer(typeof(ProFTPConnection).BaseType, typeof(CodeDomSerializer));

			return baseSerializer.Deserialize(manager, codeDomObject);
		}

		/// <summary>
		/// Defers to the default CodeDomSerializer to perform its work.
		/// </summary>
		/// <param name="manager">The serialization manager to use.</param>
		/// <param name="value">The object to serialize.</param>
		/// <returns>A CodeDomObject indicating the serialized data.</returns>
        public override object Serialize(IDesignerSerializationManager manager, object value)
		{
			CodeDomSerializer baseSerializer = (CodeDomSerializer)
				manager.GetSerializer(typeof(ProFTPConnection).BaseType, 
				typeof(CodeDomSerializer));
			// The extra statements are appended after the base output, so they run after the base
			// properties are assigned.
			object codeObject = baseSerializer.Serialize(manager, value);

			{
				try
				{
					// Any other result from the base serializer is returned unmodified.
					if (codeObject is CodeStatementCollection)
					{
						CodeStatementCollection statements = (CodeStatementCollection)codeObject;

						CodeExpression targetExpression = GetTargetObject(manager, value);

						ProFTPConnection ftpConnection = (ProFTPConnection)value;

						// A null property emits nothing, so the generated code leaves the property
						// at its default.
						if (ftpConnection.ClientCertificate != null)
							AddClientCertInitCode(ftpConnection, statements, targetExpression);

						if (ftpConnection.SocksProxySettings != null)
							AddSocksProxyInitCode(ftpConnection, statements, targetExpression);
					}
				}
				catch(Exception ex) 
				{
					// On failure the base statements are still returned, so the form code keeps
					// the base properties.
					MessageBox.Show(ex.GetType().FullName + ": " + ex.Message + "\n" + ex.StackTrace, "Serialization Error");
				}
			}
			return codeObject;
		}

		/// <summary>
		/// Add statement(s) to the client certificate. We use the
		/// factory methods rather than the ctor because they throw 
		/// more useful exceptions (e.g. indicating file is in the
		/// wrong format. All certificates must have an extension.
		/// </summary>
        private void AddClientCertInitCode(ProFTPConnection conn, 
			CodeStatementCollection statements, 
			CodeExpression targetExpression) 
		{
			ProFTPCertificate cert = conn.ClientCertificate;
			// The file extension picks the factory method, using the same case-insensitive test as
			// PromptForCertificate.
			string certFileName = cert.CertFile;

			CodeExpression[] paramList = null;
			string method = null;

			if(certFileName.ToUpper().EndsWith(".CER"))
			{
				method = "CreateFromCER";
				paramList = new CodeExpression[]
					{
						new CodePrimitiveExpression(certFileName)
					};
			}
			else if(certFileName.ToUpper().EndsWith(".PEM"))
			{
				method = "CreateFromPEM";
				paramList = new CodeExpression[]
					{
						new CodePrimitiveExpression(certFileName)
					};
			}
			else if(certFileName.ToUpper().EndsWith(".PFX"))
			{
				// The PFX password is written as a string literal into the generated form code.
				method = "CreateFromPFX";
				paramList = new CodeExpression[]
					{
						new CodePrimitiveExpression(certFileName),
						new CodePrimitiveExpression(cert.CertFilePassword)
					};
			}
			// Initialize the ClientCertificate property.
			CodeTypeReferenceExpression type = new CodeTypeReferenceExpression(typeof(ProFTPCertificate));
			CodeMethodInvokeExpression methodInvoke = new CodeMethodInvokeExpression(type, method, paramList);
			// The same property reference is used below as the target of AssociatePrivateKey. The
			// call is added after the assignment so it acts on the new certificate.
			CodePropertyReferenceExpression conneProp  = new CodePropertyReferenceExpression(targetExpression, "ClientCertificate");
			statements.Add(new CodeAssignStatement(conneProp, methodInvoke));

			// Now create statement for private key
			paramList = new CodeExpression[]
				{
					new CodePrimitiveExpression(cert.KeyFile),
					new CodePrimitiveExpression(cert.KeyFilePassword)
				};
			// Key file path and key password are written as literals into the generated code.
			statements.Add(new CodeMethodInvokeExpression(conneProp, "AssociatePrivateKey", paramList));
		}

		/// <summary>
		/// Adds code to restore the SocksContext instance on the ProFTPConnection
		/// component.
		/// </summary>
        private void AddSocksProxyInitCode(ProFTPConnection conn, 
			CodeStatementCollection statements, 
			CodeExpression targetExpr) 
		{
			SocksContext sockContext = conn.SocksProxySettings;			

			// Initialize the SocksProxySettings property.
			CodePropertyReferenceExpression ftpConnProp  = new CodePropertyReferenceExpression(targetExpr, "SocksProxySettings");

			// Socks4Context is rebuilt with a single four-argument constructor call: address,
			// port, user name and client name resolution.
			if (sockContext is Socks4Context)
			{
				Socks4Context ctxt = (Socks4Context)sockContext;
				statements.Add(
					new CodeAssignStatement(ftpConnProp,
					new CodeObjectCreateExpression(typeof(Socks4Context),
					new CodePrimitiveExpression(ctxt.ProxyAddress.ToString()),
					new CodePrimitiveExpression(ctxt.ProxyPort),
					new CodePrimitiveExpression(ctxt.UserName),
					new CodePrimitiveExpression(ctxt.UseClientNameResolution))));
			} 
			else
			{
				// Any context that is not Socks4Context is cast to Socks5Context. Any other type
				// throws here, and the exception is reported by Serialize.
				Socks5Context ctxt = (Socks5Context)sockContext;

				// init object with simple ctor
				statements.Add(
					new CodeAssignStatement(ftpConnProp,
					new CodeObjectCreateExpression(typeof(Socks5Context),
					new CodePrimitiveExpression(ctxt.ProxyAddress.ToString()),
					new CodePrimitiveExpression(ctxt.ProxyPort)
					)));

				// We will create sequence in this order:
				//  ((Socks5Context)conn.SocksProxySettings).AuthMethods.Add(new Socks5NoAuthMethod());
				//  ((Socks5Context)conn.SocksProxySettings).AuthMethods.Add(new Socks5UserNamePasswordAuthMethod(...));

				// init object with cast expr
				CodeCastExpression sockContext2 = new CodeCastExpression(typeof(Socks5Context), ftpConnProp);

				// now init AuthMethods
				CodePropertyReferenceExpression sockAuthMethodsProp  = new CodePropertyReferenceExpression(sockContext2, "AuthMethods");

				// One Add call is emitted per method in list order, so the generated code rebuilds
				// AuthMethods in the same order.
				CodeExpression sockMethod;
				foreach (Socks5AuthMethod authMethod in ctxt.AuthMethods)
				{
					// Reset on each pass so a method type not handled below does not reuse the
					// previous pass's expression.
					sockMethod = null;

					// Create object with simple ctor
					if (authMethod is Socks5NoAuthMethod)
						sockMethod = new CodeObjectCreateExpression(typeof(Socks5NoAuthMethod));
					else if (authMethod is Socks5UserNamePasswordAuthMethod)
						sockMethod = new CodeObjectCreateExpression(typeof(Socks5UserNamePasswordAuthMethod), 
							new CodePrimitiveExpression(((Socks5UserNamePasswordAuthMethod)authMethod).UserName),
							new CodePrimitiveExpression(((Socks5UserNamePasswordAuthMethod)authMethod).Password));

					// Now add auth method object to list
					statements.Add(
						new CodeMethodInvokeExpression(sockAuthMethodsProp, "Add", 
						sockMethod));
				}
			}

			// init public proxy address separately as not supported on all ctors
			if (sockContext.PublicProxyAddress != null 
				&& sockContext.PublicProxyAddress.Trim().Length > 0)
			{
				// Emitted after the context is created, and only when the address has non-blank
				// text. An empty or whitespace-only address emits nothing.
				CodePropertyReferenceExpression sockPublicProxyAddressProp  = new CodePropertyReferenceExpression(ftpConnProp, "PublicProxyAddress");
				statements.Add(
					new CodeAssignStatement(sockPublicProxyAddressProp, 
					new CodePrimitiveExpression(sockContext.PublicProxyAddress)));
			}
		}

		/// <summary>
		/// Gets the expression for the target object for which the CodeDom
		/// objects are being generated.
		/// </summary>
		/// <param name="manager">The serialization manager.</param>
		/// <param name="codeDomObject">The object that is being serialized.</param>
		/// <returns>A CodeExpression that can be used to reference the object.</returns>
        protected CodeExpression GetTargetObject(IDesignerSerializationManager manager, object codeDomObject)
		{
			// Returns the expression already recorded for this object during serialization, such
			// as the field reference for the component.
			return GetExpression(manager, codeDomObject);
		}
	}
}
