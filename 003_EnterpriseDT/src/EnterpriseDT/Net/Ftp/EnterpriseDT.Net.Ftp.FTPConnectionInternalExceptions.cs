using System;

namespace EnterpriseDT.Net.Ftp
{
    /// <summary>
    /// Represents an exception in communication with FTP server control connection.
    /// </summary>
    [Serializable]
    public class FTPConnectionClosedException : FTPException
    {
        /// <summary>
        /// Construct a <see cref="FTPConnectionClosedException"/> with the specified message.
        /// </summary>
        /// <param name="message">detail message</param>
        public FTPConnectionClosedException(String message)
            : base(message)
        {
        }

        /// <summary>
        /// Construct a <see cref="FTPConnectionClosedException"/> for multi-part reply.
        /// </summary>
        /// <param name="message">detail message</param>
        /// <param name="replyCode">3-digit reply code</param>
        public FTPConnectionClosedException(String message, String replyCode)
            : base(message, replyCode)
        {
        }
    }

    /// <summary>
    /// Raised when a server reply cannot be read as a well-formed FTP reply. It sits under
    /// FTPException, so FTPException handlers catch it.
    /// </summary>
    [Serializable]
    public class MalformedReplyException : FTPException
    {
        /// <summary>
        /// Constructs a new <see cref="MalformedReplyException"/> with the specified 
        /// detail message.
        /// </summary>
        /// <param name="message">the detail message</param>
        public MalformedReplyException(String message)
            : base(message)
        {
        }
    }


    /// <summary>
    /// Derives from IOException rather than FTPException. Handlers catching IOException get it, and
    /// FTPException handlers do not.
    /// </summary>
    [Serializable]
    public class ControlChannelIOException : System.IO.IOException
    {
        /// <summary>
        /// Construct an exception
        /// </summary>
        public ControlChannelIOException()
            : base()
        {
        }

        /// <summary>
        /// Construct an exception
        /// </summary>
        /// <param name="message">detail message</param>
        public ControlChannelIOException(String message)
            : base(message)
        {
        }
    }


    /// <summary>
    /// Derives from ApplicationException, outside both the FTPException and IOException trees. Only
    /// handlers naming it or one of its base types catch it.
    /// </summary>
    [Serializable]
    public class RestartParsingException : ApplicationException
    {
        /// <summary>
        /// Construct a <see cref="RestartParsingException"/>
        /// </summary>
        public RestartParsingException()
            : base()
        {
        }

    }
}
