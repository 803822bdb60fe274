using System;

namespace EnterpriseDT.Net.Ftp
{
    /// <summary>
    ///     A type of FTPEventArgs that can be cancelled, with the option
    ///     of specifying an exception describing the reason for the
    ///     action being cancelled.
    /// </summary>
    public class FTPCancelableEventArgs : FTPEventArgs
        {
        /// <summary>
        /// Cancel always starts from the constructor's defaultCancelValue, so this initializer is
        /// always overwritten.
        /// </summary>
        bool	_cancel = false;
        bool	_canBeCancelled = true;

        /// <summary>
        /// Null means the preceding processing succeeded. Succeeded is derived solely from this
        /// field.
        /// </summary>
        Exception _exception = null;

        /// <summary>
        ///     Protected construtor for creating a type of event which is cancelable.
        /// </summary>
        /// <param name="canBeCancelled">
        ///     Indicates whether this FTPCancelableEventArgs can be cancelled.
        ///
        /// </param>
        /// <param name="defaultCancelValue">
        ///     The default value of the Cancel property.  That is, this value will hold
        ///     unless it is changed by the event signalee.
        ///
        /// </param>
        /// <param name="ex">
        ///     The exception that will describe the reason for the event being cancelled,
        ///     or null if no exception occurred and the event was simply cancelled without
        ///     an exception.
        ///
        /// </param>
        protected FTPCancelableEventArgs(bool canBeCancelled, bool defaultCancelValue, Exception ex)
            {
            // The cancel flag and the cancelable flag are stored independently. A caller may pass
            // canBeCancelled false together with defaultCancelValue true.
            _cancel         = defaultCancelValue;
            _canBeCancelled = canBeCancelled;

            _exception = ex;
            }

        /// <summary>
        ///     Determines whether or not the event should be cancelled (the value may
        ///     be set by the signallee, indicating that he wishes the operation to be
        ///     cancelled.
        /// 
        /// </summary>
        public virtual bool Cancel
            {
            get
                {
                return(_cancel);
                }

            set
                {
                // Stores the value whatever _canBeCancelled holds. IsCancelable reports that flag
                // on its own.
                _cancel = value;
                }
            }
            
            /// <summary>
            ///     Determines whether or not the event can actually be cancelled (some events
            ///     cannot be cancelled because it is too late to cancel them).
            /// 
            /// </summary>
        internal bool IsCancelable()
            {
            return(_canBeCancelled);
            }
            
            /// <summary>
            ///     Determines whether the processing that took place before this event was raised
            ///     succeeded.  If it was not successful, then the Exception property will be non-null.
            /// 
            /// </summary>
        public bool Succeeded 
            {
            get
                {
                // Cancel plays no part here, so an event that is cancelled without an exception
                // still counts as succeeded.
                return(_exception == null);
                }
            }
            
            /// <summary>
            ///     If the event was raised due to an error, this property
            ///     will be populated with an appropriate exception.  In
            ///     this case, the Cancel property has no relevance.
            /// 
            /// </summary>
        public Exception Exception
            {
            get
                {
                return(_exception);
                }
            }
        }
}
