/*
 * Generates designer code for an FTP connection. The serializer registered for FTPConnection
 * writes the usual statements, and when SocksProxySettings is set, statements are appended that
 * rebuild the proxy context. AddSocksProxySettings writes a Socks4Context constructor call, or a
 * Socks5Context constructor call followed by one AuthMethods.Add per auth method, and then the
 * public proxy address if it is not blank. Errors while appending are reported to the manager
 * instead of thrown.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.CodeDom;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Forms;
using System.Drawing.Design;
using EnterpriseDT.Util.Socks;
namespace FtpConnectionSerializers
{
    [Obsolete("This component is no longer supported.")]
    internal class FtpConnectionSerializer : CodeDomSerializer
	{
		public override object Deserialize(IDesignerSerializationManager manager, object  codeObject)
		{
			return ((CodeDomSerializer)manager.GetSerializer(typeof(FTPConnection), typeof(CodeDomSerializer))).Deserialize(manager, codeObject);
		}
		public override object Serialize(IDesignerSerializationManager manager, object  value)
		{
			object result = ((CodeDomSerializer)manager.GetSerializer(typeof(FTPConnection), typeof(CodeDomSerializer))).Serialize(manager, value);
			try
			{
				if (result is CodeStatementCollection)
				{
					CodeStatementCollection statements = (CodeStatementCollection)result;
					CodeExpression target = GetTargetExpression(manager, value);
					// The value is cast to ExFTPConnection, so a value of any other type ends in
					// the catch below and is reported through ReportError.
					ExFTPConnection connection = (ExFTPConnection)value;
					if (connection.SocksProxySettings != null)
					{
						AddSocksProxySettings(connection, statements, target);
					}
				}
			}
			catch (Exception ex)
			{
				manager.ReportError(ex);
			}
			return result;
		}
		private void AddSocksProxySettings(ExFTPConnection  connection, CodeStatementCollection  statements, CodeExpression  target)
		{
			SocksContext context = connection.SocksProxySettings;
			CodePropertyReferenceExpression property = new CodePropertyReferenceExpression(target, "SocksProxySettings");
			// Any context that is not a Socks4Context is handled as a Socks5Context in the else
			// branch.
			if (context is Socks4Context)
			{
				Socks4Context socks4 = (Socks4Context)context;
				CodeExpression[] socks4Arguments = new CodeExpression[4];
				// The address is written as its ToString text, so the generated constructor call
				// receives a string literal.
				socks4Arguments[0] = new CodePrimitiveExpression(socks4.ProxyAddress.ToString());
				socks4Arguments[1] = new CodePrimitiveExpression(socks4.ProxyPort);
				socks4Arguments[2] = new CodePrimitiveExpression(socks4.UserName);
				socks4Arguments[3] = new CodePrimitiveExpression(socks4.UseClientNameResolution);
				statements.Add(new CodeAssignStatement(property, new CodeObjectCreateExpression(typeof(Socks4Context), socks4Arguments)));
			}
			else
			{
				Socks5Context socks5 = (Socks5Context)context;
				CodeExpression[] socks5Arguments = new CodeExpression[2];
				socks5Arguments[0] = new CodePrimitiveExpression(socks5.ProxyAddress.ToString());
				socks5Arguments[1] = new CodePrimitiveExpression(socks5.ProxyPort);
				statements.Add(new CodeAssignStatement(property, new CodeObjectCreateExpression(typeof(Socks5Context), socks5Arguments)));
				// In the generated code, AuthMethods is reached through a cast to Socks5Context,
				// which matches the object assigned just above.
				CodePropertyReferenceExpression authMethods = new CodePropertyReferenceExpression(new CodeCastExpression(typeof(Socks5Context), property), "AuthMethods");
				// The generated Add calls follow the order of the live AuthMethods list, so the
				// methods are rebuilt in the same order.
				foreach (Socks5AuthMethod method in socks5.AuthMethods)
				{
					CodeExpression create = null;
					if (method is Socks5NoAuthMethod)
					{
						create = new CodeObjectCreateExpression(typeof(Socks5NoAuthMethod));
					}
					else
					{
						if (method is Socks5UserNamePasswordAuthMethod)
						{
							CodeExpression[] authArguments = new CodeExpression[2];
							authArguments[0] = new CodePrimitiveExpression(((Socks5UserNamePasswordAuthMethod)method).UserName);
							authArguments[1] = new CodePrimitiveExpression(((Socks5UserNamePasswordAuthMethod)method).Password);
							create = new CodeObjectCreateExpression(typeof(Socks5UserNamePasswordAuthMethod), authArguments);
						}
					}
					statements.Add(new CodeMethodInvokeExpression(authMethods, "Add", new CodeExpression[] {create}));
				}
			}
			// A null, empty or whitespace-only public address writes nothing; for example, "  "
			// trims to length 0 and is skipped.
			if (context.PublicProxyAddress != null && context.PublicProxyAddress.Trim().Length > 0)
			{
				CodePropertyReferenceExpression publicAddress = new CodePropertyReferenceExpression(property, "PublicProxyAddress");
				statements.Add(new CodeAssignStatement(publicAddress, new CodePrimitiveExpression(context.PublicProxyAddress)));
			}
		}
		protected CodeExpression GetTargetExpression(IDesignerSerializationManager  manager, object  value)
		{
			return this.GetExpression(manager, value);
		}
	}
}
