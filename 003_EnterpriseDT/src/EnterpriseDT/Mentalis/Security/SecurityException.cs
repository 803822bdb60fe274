/*
 * Exception type for the security library, with the usual constructors for no message, a message,
 * a message with an inner exception, and deserialization.
 */
using System;
using System.Runtime.Serialization;

namespace EnterpriseDT.Mentalis.Security
{
	/// <summary>
	/// Represents a Mentalis.org Security Library Exception.
	/// </summary>
	[Serializable]
	public class SecurityException : Exception
	{		
		public SecurityException()
		{
		}

		public SecurityException( string message ) : base( message )
		{
		}

		public SecurityException( string message, Exception inner ) : base( message, inner )
		{
		}

		protected SecurityException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}
	}
}
