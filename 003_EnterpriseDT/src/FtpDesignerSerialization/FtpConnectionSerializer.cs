/*
 * Generates designer code for an FTP connection component. The default serializer registered for
 * FTPConnection produces the base statements, and this class then appends statements that rebuild
 * the connection's SOCKS proxy settings. Serialize gets that default serializer from the manager
 * and runs it. When the result is a statement collection, Serialize finds the expression that
 * names the connection and passes both to SerializeSocksProxy. Deserialize hands all its work to
 * the same default serializer. Errors raised while adding the proxy statements are reported to the
 * manager, and the default output is returned either way.
 */
using System;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.CodeDom;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Util.Socks;
namespace FtpDesignerSerialization
{
	internal class FtpConnectionSerializer : CodeDomSerializer
	{
		// Methods
		static FtpConnectionSerializer()
		{
		}
		
		public FtpConnectionSerializer ()
		{
		}

		/// <summary>
		/// Delegates entirely to the serializer the manager supplies for FTPConnection; no extra
		/// handling is added here for the SOCKS statements that Serialize writes.
		/// </summary>
		public override object Deserialize(IDesignerSerializationManager manager, object o)
		{
			CodeDomSerializer serializer;
			serializer = (CodeDomSerializer) manager.GetSerializer(typeof(FTPConnection), typeof(CodeDomSerializer));
			return serializer.Deserialize(manager, o);
		}
		
		public override object Serialize(IDesignerSerializationManager manager, object value)
		{
			CodeDomSerializer serializer;
			object serialize;
			serializer = (CodeDomSerializer) manager.GetSerializer(typeof(FTPConnection), typeof(CodeDomSerializer));
			serialize = serializer.Serialize(manager, value);
			try
			{
				// Only a statement collection can take extra statements; any other result is
				// returned unchanged.
				if (serialize is CodeStatementCollection)
				{
					CodeStatementCollection statements;
					CodeExpression connectionExpression;
					statements = (CodeStatementCollection) serialize;
					connectionExpression = this.GetTargetExpression(manager, value);
					ExFTPConnection connection;
					// The cast assumes the component is an ExFTPConnection; if it is not, the
					// InvalidCastException lands in the catch below and the default statements are
					// still returned.
					connection = (ExFTPConnection) value;
					// With no proxy configured, nothing is appended and the default output stays
					// as it was.
					if (connection.SocksProxySettings != null)
					{
						this.SerializeSocksProxy(connection, statements, connectionExpression);
					}
				}
			}
			catch(Exception exception)
			{
				// The error goes to the designer through the manager instead of escaping from
				// Serialize.
				manager.ReportError(exception);
			}
			return serialize;
		}
		
		// Private Methods
		private void SerializeSocksProxy (ExFTPConnection sourceConnection, CodeStatementCollection statements, CodeExpression connectionExpression)
		{
			SocksContext context = sourceConnection.SocksProxySettings;
			// Every statement built here targets connection.SocksProxySettings and is appended to
			// the end of the collection, so it runs after the default statements.
			CodePropertyReferenceExpression contextExpression = new CodePropertyReferenceExpression(connectionExpression, "SocksProxySettings");
			if (context is Socks4Context)
			{
				Socks4Context socksContext4 = (Socks4Context) context;
				CodeExpression[] arguments = new CodeExpression[4];
				// One assignment is emitted, with the address written as its string form; for
				// example, port 1080, user name "ftp" and name resolution off yield
				// SocksProxySettings = new Socks4Context(address, 1080, "ftp", false).
				arguments[0] = new CodePrimitiveExpression(socksContext4.ProxyAddress.ToString());
				arguments[1] = new CodePrimitiveExpression(socksContext4.ProxyPort);
				arguments[2] = new CodePrimitiveExpression(socksContext4.UserName);
				arguments[3] = new CodePrimitiveExpression(socksContext4.UseClientNameResolution);
				statements.Add(new CodeAssignStatement(contextExpression, new CodeObjectCreateExpression(typeof(Socks4Context), arguments)));
			}
			else
			{
				// Any context that is not a Socks4Context is treated as SOCKS5; a context of
				// another type throws here, and Serialize reports the error.
				Socks5Context socksContext5 = (Socks5Context) context;
				CodeExpression[] arguments = new CodeExpression[2];
				arguments[0] = new CodePrimitiveExpression(socksContext5.ProxyAddress.ToString());
				arguments[1] = new CodePrimitiveExpression(socksContext5.ProxyPort);
				statements.Add(new CodeAssignStatement(contextExpression, new CodeObjectCreateExpression(typeof(Socks5Context), arguments)));
				// The generated code reads AuthMethods through a cast to Socks5Context, after the
				// assignment above has created the new context.
				CodeCastExpression castExpression = new CodeCastExpression(typeof(Socks5Context), contextExpression);
				CodePropertyReferenceExpression authMethodsExpression = new CodePropertyReferenceExpression(castExpression, "AuthMethods");
				// One Add call is emitted per configured method, in list order; for a no-auth
				// method followed by a user name/password method, two Add statements follow the
				// assignment.
				foreach (Socks5AuthMethod method in socksContext5.AuthMethods)
				{
					CodeExpression methodExpression = null;
					if (method is Socks5NoAuthMethod)
					{
						methodExpression = new CodeObjectCreateExpression(typeof(Socks5NoAuthMethod), new CodeExpression[0]);
					}
					else if (method is Socks5UserNamePasswordAuthMethod)
					{
						Socks5UserNamePasswordAuthMethod userNameMethod = (Socks5UserNamePasswordAuthMethod) method;
						CodeExpression[] methodArguments = new CodeExpression[2];
						methodArguments[0] = new CodePrimitiveExpression(userNameMethod.UserName);
						methodArguments[1] = new CodePrimitiveExpression(userNameMethod.Password);
						methodExpression = new CodeObjectCreateExpression(typeof(Socks5UserNamePasswordAuthMethod), methodArguments);
					}
					CodeExpression[] addArguments = new CodeExpression[1];
					addArguments[0] = methodExpression;
					statements.Add(new CodeMethodInvokeExpression(authMethodsExpression, "Add", addArguments));
				}
			}
			// PublicProxyAddress is written only when it holds non-whitespace text, and it comes
			// after the context is created so it is set on the new object.
			if ((context.PublicProxyAddress != null) && (context.PublicProxyAddress.Trim().Length > 0))
			{
				CodePropertyReferenceExpression publicAddressExpression = new CodePropertyReferenceExpression(contextExpression, "PublicProxyAddress");
				statements.Add(new CodeAssignStatement(publicAddressExpression, new CodePrimitiveExpression(context.PublicProxyAddress)));
			}
		}
		
		/// <summary>
		/// Returns the expression the serialization manager already holds for value, which becomes
		/// the target of the appended assignments.
		/// </summary>
		protected CodeExpression GetTargetExpression(IDesignerSerializationManager manager, object value)
		{
			return base.GetExpression(manager, value);
		}
	}
}
