/*
 * Exception raised for SOCKS failures; its constructors pass the message through String.Format, so
 * braces in the message act as placeholders for the arguments.
 */
using System.Security.Permissions;
using System;
namespace EnterpriseDT.Util.Socks
{
    [Serializable]
    public class SocksException : System.ApplicationException
    {
        
        internal  SocksException( string message, params object[] arguments )
            : base(String.Format(message, arguments))
        {
        }

		internal SocksException(Exception exception, string message, params object[] arguments)
			: base(string.Format(message, arguments), exception)
		{
		}
    }
}
