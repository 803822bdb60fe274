using System;
using EnterpriseDT.Util.Debug;
using System.Text;

namespace App.Sftp{
	/// <summary>
	///	Abstract base class that represents generic SFTP messages. The core attributes 
	///	of messages are their Type and subsequent sequence Number.
	/// </summary>
	internal abstract class SftpMessage{
		// 
		// The type of message
		//
		byte	type;

		//
		// The length of this message
        //
        int length;

        /// <summary>
        ///		Some messages are only present in certain versions of the protocol, 
        ///		so this constant represents 'no version'
        /// </summary>
        internal const int DefaultFlags = 0;

        //
        // Request ID of message
        //
        int requestId;

		//
		//	Logger for this class
		//
		protected static Logger log = Logger.GetLogger("SFTPMessage");

        #region Properties

        /// <summary>
        /// Get the request type.
        /// </summary>
        /// <returns>The request type</returns>
        internal byte Type()
        {
            return type;
        }

        /// <summary>
        /// Return the total length of this message, excluding the 4-byte
        /// length field.
        /// </summary>
        /// <returns></returns>
        internal virtual int Length 
        {
            // Stays 0 for messages built with the type-only constructor unless a subclass
            // overrides Length.
            get
            {
                return length;
            }
        }

        /// <summary>
        /// Get the request ID.
        /// </summary>
        /// <returns>The request Number</returns>
        internal int RequestId()
        {
            // Stays 0 until SetRequestId is called, because no constructor sets it.
            return requestId;
        }

        #endregion

        /// <summary>
        /// Set the request ID
        /// </summary>
        internal void SetRequestId(int id)
        {
            requestId = id;
        }

        /// <summary>
        /// Serialize the payload contents of the message. No message
        /// length integer, byte type, or any other headers are included.
        /// </summary>
        /// <returns>Byte array containing the payload</returns>
        internal virtual byte[] ToByteArray2()
        {
            // Subclasses that send a payload must override this, because the base version always
            // throws.
            throw new NotImplementedException("ToByteArray()");
        }

        /// <summary>
        /// Construct a message using the given message type. 
        /// </summary>
        /// <param name="messageType">the type of message, eg FileExists</param>
        internal SftpMessage(byte messageType){
			type = messageType;
		}

        /// <summary>
        /// Used when the length is already known, such as a message read from the wire; the value
        /// excludes the 4-byte length field.
        /// </summary>
        internal SftpMessage(byte messageType, int messageLength){
            type = messageType;
            length = messageLength;
        }
        
        /// <summary>
        /// Log using the given message
        /// </summary>
        /// <param name="prefix"></param>
        internal virtual void Log(string prefix)
        {
            // ALL is checked first and goes through the virtual ToString, so a subclass override
            // shows up only at that level.
            if (log.IsEnabledFor(Level.ALL)) {
                log.Log(Level.ALL, prefix+": "+ToString(), null);
            }
            else if (log.IsEnabledFor(Level.DEBUG)) {
                // At debug level the non-virtual BuildDescription is used, so subclass ToString
                // overrides never reach this log line.
                log.Log(Level.DEBUG, prefix+": "+BuildDescription());
            }
        }

        /// <summary>
        /// Retrieve string information for this message
        /// </summary>
        /// <returns>String of this messages type and ID</returns>
        public override string ToString()
        {
            return BuildDescription();
        }

        /// <summary>
        /// Retrieve string information for this message
        /// </summary>
        /// <returns>String of this messages type and ID</returns>
        internal string BuildDescription()
        {
            // Produces "Name=X,Type=n,RequestID=m"; Type is appended as a byte, so it prints as a
            // decimal number, not a character.
            StringBuilder str = new StringBuilder("Name=");
            // Name is abstract, so calling this from a base constructor would run a subclass
            // getter before its fields are set.
            str.Append(Name).Append(",")
               .Append("Type=").Append(type).Append(",")
               .Append("RequestID=").Append(RequestId());
            return str.ToString();
        }

        /// <summary>
        /// Name of this message type. Again must be implemented by
        /// superclasses.
        /// </summary>
        internal abstract String Name { get; }
        
    }
}
