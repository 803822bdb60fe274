using EnterpriseDT.Util;

namespace EnterpriseDT.Net.Ftp
{
    /// <summary> An event that indicates that a user is logging in.
    /// 
    /// </summary>
    public class FTPLogInEventArgs : FTPEventArgs
        {
        /// <summary>
        /// All three values are stored exactly as passed and are only exposed through read-only
        /// properties.
        /// </summary>
        internal FTPLogInEventArgs(string userName, string password, bool hasLoggedIn)
            {
            this._userName = userName;
            this._password = password;
            this._hasLoggedIn = hasLoggedIn;
            }

        /// <summary>   
        /// Indicates the username being used for login.
        ///   
        /// </summary> 
        public string UserName
            {
            get
                {
                return _userName;
                }
            }

        /// <summary>   
        /// Indicates the password being used for login.
        /// 
        /// </summary> 
        public string Password
            {
            get
                {
                // Returns the password exactly as supplied, so any handler of this event can read
                // it.
                return _password;
                }
            }
        /// <summary>
        /// <p>Notification for an indication that the login procedure has
        /// completed.  A return status of false here indicates that the login
        /// procedure has failed - the login properties could be changed in this
        /// event to allow another retry to take place.
        /// </p>
        ///
        /// </summary>
        public bool HasLoggedIn
            {
            get
                {
                return _hasLoggedIn;
                }
            }

        private string _userName;
        private string _password;
        /// <summary>
        /// The constructor always assigns this field, so the initializer never takes effect.
        /// </summary>
        private bool _hasLoggedIn = false;
        }
}
