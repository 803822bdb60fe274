using System;

namespace EnterpriseDT.Net.Ftp
{
    /// <summary> Class describing a connection event.
    /// 
    /// </summary>
    public class FTPConnectionEventArgs : FTPEventArgs
        {
        /// <summary>
        /// The connected flag and the exception are independent parameters. Nothing here ties
        /// IsConnected to whether Exception is null.
        /// </summary>
        internal FTPConnectionEventArgs(
            string serverAddress, 
            int serverPort,
            bool connected,
            Exception exception)
            {
            this._serverAddress = serverAddress;
			// The port is kept as whatever int is passed in, and no range is enforced here.
			this._serverPort = serverPort;
            this._connected = connected;
            this._exception = exception;
            }
        /// <summary>
        /// Gets the address of the server to which we are connecting.
        /// 
        /// </summary>
        public string ServerAddress
            {
            get
                {
                return _serverAddress; 
                }
            }
        /// <summary>
        /// Gets the port of the server to which we are connecting.
        /// 
        /// </summary>
        public int ServerPort
            {
            get
                {
                return _serverPort;
                }
            }

        /// <summary>
        /// Determines whether the client has successfully connected to the server.
        /// 
        /// </summary>
        public bool IsConnected
            {
            get
                {
                // Read this together with Exception. A false value with a null Exception is
                // possible, because the caller sets each one separately.
                return _connected;
                }
            }

        /// <summary>
        ///     If the connection operation was not successful, this property
        ///     will be populated with an appropriate exception; otherwise it is null.
        /// 
        /// </summary>
        public Exception Exception
            {
            get
                {
                return(_exception);
                }
            }

        private string		_serverAddress;
        private int			_serverPort;
        private bool		_connected;
        private Exception	_exception;
        }
}
