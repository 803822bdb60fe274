/*
 * Designer code serializer for ExFTPConnection components. It lets the serializer that the manager
 * supplies for FTPConnection produce the default code, then appends statements that rebuild the
 * SOCKS proxy settings on the same instance. Serialize drives the work: GetTargetExpression
 * supplies the expression naming the instance, and SerializeSocksSettings adds statements to the
 * collection the default serializer returned. Deserialize reads code back through that same
 * FTPConnection serializer.
 */
using System;
using System.ComponentModel.Design.Serialization;
using System.CodeDom;
using EnterpriseDT.Net.Ftp;

namespace Ftp.Design
{
    internal class FtpConnectionSerializer : CodeDomSerializer
    {
        public override object Deserialize( IDesignerSerializationManager manager, object codeObject )
        {
            // Hands the whole code object to the serializer registered for FTPConnection; nothing
            // here treats the appended SOCKS statements specially.
            CodeDomSerializer baseSerializer = (CodeDomSerializer)manager.GetSerializer( typeof( FTPConnection ), typeof( CodeDomSerializer ) );
            return baseSerializer.Deserialize( manager, codeObject );
        }

        public override object Serialize( IDesignerSerializationManager manager, object value )
        {
            // first, call the base class to serialize the object by default
            CodeDomSerializer baseSerializer = (CodeDomSerializer)manager.GetSerializer( typeof( FTPConnection ), typeof( CodeDomSerializer ) );
            // Default output is produced first, so the SOCKS statements added below always come
            // after whatever the default serializer emitted.
            object codeObject = baseSerializer.Serialize( manager, value );

            // non-default logic: SocksProxySettings
            try
            {
                // Only a statement collection can take extra statements; any other result is
                // returned exactly as the default serializer built it.
                if( codeObject is CodeStatementCollection )
                {
                    CodeStatementCollection statements = (CodeStatementCollection)codeObject;

                    // get a reference to access to the instance
                    CodeExpression expr = GetTargetExpression( manager, value );
                    // The cast assumes the component is an ExFTPConnection; an
                    // InvalidCastException here is caught below like any other failure.
                    ExFTPConnection conn = (ExFTPConnection)value;

                    if( conn.SocksProxySettings != null )
                        SerializeSocksSettings( conn, statements, expr );
                }
            } 
                
            catch( Exception ex )
            {
                // Errors go to the designer through the manager instead of propagating, and the
                // default code is still returned, so a failure costs only the SOCKS statements not
                // yet added.
                manager.ReportError( ex );
            }

            return codeObject;
        }
        /// <summary>
        /// Emits code that recreates conn.SocksProxySettings on the instance named by expr. SOCKS4
        /// gets one constructor assignment. SOCKS5 gets a constructor assignment followed by one
        /// AuthMethods.Add call per configured method. Either kind may then get a
        /// PublicProxyAddress assignment. Any context that is not a Socks4Context is cast to
        /// Socks5Context.
        /// </summary>
        private void SerializeSocksSettings( ExFTPConnection conn, CodeStatementCollection statements, CodeExpression expr )
        {
            EnterpriseDT.Util.Socks.SocksContext s1ctx = conn.SocksProxySettings;

            CodePropertyReferenceExpression left = 
                new CodePropertyReferenceExpression( expr, "SocksProxySettings" );

            if( s1ctx is EnterpriseDT.Util.Socks.Socks4Context )
            {
                EnterpriseDT.Util.Socks.Socks4Context s4ctx = (EnterpriseDT.Util.Socks.Socks4Context)s1ctx;

                // Generated form: SocksProxySettings = new Socks4Context(address, port, userName,
                // useClientNameResolution), with the address written as its ToString text.
                statements.Add( new CodeAssignStatement(
                    left,
                    new CodeObjectCreateExpression( typeof(EnterpriseDT.Util.Socks.Socks4Context),
                        new CodePrimitiveExpression( s4ctx.ProxyAddress.ToString() ),
                        new CodePrimitiveExpression( s4ctx.ProxyPort ),
                        new CodePrimitiveExpression( s4ctx.UserName ),
                        new CodePrimitiveExpression( s4ctx.UseClientNameResolution ) ) ) );
            }
            else
            {
                EnterpriseDT.Util.Socks.Socks5Context s5ctx = (EnterpriseDT.Util.Socks.Socks5Context)s1ctx;

                statements.Add( new CodeAssignStatement(
                    left,
                    new CodeObjectCreateExpression( typeof(EnterpriseDT.Util.Socks.Socks5Context),
                        new CodePrimitiveExpression( s5ctx.ProxyAddress.ToString() ),
                        new CodePrimitiveExpression( s5ctx.ProxyPort ) ) ) );

                // The AuthMethods calls go through a cast of the SocksProxySettings property to
                // Socks5Context, reading back the object assigned just above.
                CodeCastExpression cast = new CodeCastExpression( typeof( EnterpriseDT.Util.Socks.Socks5Context ), left );

                // add auth methods
                CodePropertyReferenceExpression left2 = 
                    new CodePropertyReferenceExpression( cast, "AuthMethods" );
                    
                foreach( EnterpriseDT.Util.Socks.Socks5AuthMethod authMethod in s5ctx.AuthMethods )
                {
                    CodeExpression exp = null;
                    // Each auth method becomes a new object in the generated code; for the user
                    // name and password method, both values are written as string literals.
                    if( authMethod is EnterpriseDT.Util.Socks.Socks5NoAuthMethod )
                    {
                        exp = new CodeObjectCreateExpression( typeof(EnterpriseDT.Util.Socks.Socks5NoAuthMethod) );
                    }
                    else if( authMethod is EnterpriseDT.Util.Socks.Socks5UserNamePasswordAuthMethod )
                    {
                        CodeExpression[] parameters = new CodeExpression[2];
                        parameters[0] = new CodePrimitiveExpression( ((EnterpriseDT.Util.Socks.Socks5UserNamePasswordAuthMethod)authMethod).UserName );
                        parameters[1] = new CodePrimitiveExpression( ((EnterpriseDT.Util.Socks.Socks5UserNamePasswordAuthMethod)authMethod).Password );

                        exp = new CodeObjectCreateExpression( 
                            typeof(EnterpriseDT.Util.Socks.Socks5UserNamePasswordAuthMethod), parameters );
                    }

                    // Add calls are emitted in the order s5ctx.AuthMethods yields its items.
                    statements.Add( new CodeMethodInvokeExpression( left2, "Add", exp ) );
                }
            }

            {
                // A null, empty or whitespace-only public address emits nothing; otherwise the
                // untrimmed value is assigned.
                if( s1ctx.PublicProxyAddress != null && s1ctx.PublicProxyAddress.Trim().Length > 0 )
                {
                    CodePropertyReferenceExpression left2 = 
                        new CodePropertyReferenceExpression( left, "PublicProxyAddress" );

                    statements.Add( new CodeAssignStatement(
                        left2,
                        new CodePrimitiveExpression( s1ctx.PublicProxyAddress ) ) );
                }
            }
        }
        /// <summary>
        /// Returns the expression the base CodeDomSerializer associates with value, used as the
        /// target of every generated SocksProxySettings reference.
        /// </summary>
        protected CodeExpression GetTargetExpression( IDesignerSerializationManager manager, object value )
        {
            return base.GetExpression( manager, value );
        }
    }
}
