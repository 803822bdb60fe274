using System;

namespace EnterpriseDT.Util.Json {

    /// <summary>
    /// Implementation of JSON-RPC error
    /// </summary>
    public class JsonRpcError : JsonRpcResponse {

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="id">the id of the request this is a response to</param>
        /// <param name="code">the error code of the response</param>
        /// <param name="message">the response message</param>        
        /// <param name="data">extra data about the error (may be null)</param>
        public JsonRpcError(int id, int code, 
                            string message, object data) : 
             base(id) {
                // construct error and set members
                response[JsonRpc.ERROR] = new JsonObject();
                // Code is stored as int here, while Unmarshall only accepts long codes after
                // parsing, so the read side depends on serialization round-tripping.
                Error[JsonRpc.ERROR_CODE] = code;
                Error[JsonRpc.ERROR_MESSAGE] = message;
                // Data is always written, so a null data value still appears as an explicit
                // member.
                Error[JsonRpc.ERROR_DATA] = data;
        }

        /// <summary>
        /// Alternative constructor for default id
        /// </summary>
        /// <param name="code">the error code of the response</param>
        /// <param name="message">the response message</param>        
        /// <param name="data">extra data about the error (may be null)</param>
        public JsonRpcError(int code, 
                            string message, object data) : 
            this(0, code, message, data) {
        }

        /// <summary>
        /// Alternative constructor for default id and no data
        /// </summary>
        /// <param name="code">the error code of the response</param>
        /// <param name="message">the response message</param>
        public JsonRpcError(int code, string message) : 
            this(0, code, message, null) {
        }

        /// <summary>
        /// Alternative constructor for unknown error code. This
        /// works well with exceptions
        /// </summary>
        /// <param name="message">the response message</param>
        public JsonRpcError(string message) : 
            this (0, 0, message, null) {
        }

        /// <summary>
        /// Alternative constructor for unknown error code. This
        /// works well with exceptions where the type becomes the
        /// message.
        /// </summary>
        /// <param name="ex">the exception to report</param>
        public JsonRpcError(Exception ex) : 
            this (0, 0, null, null) {
                // "ArgumentNullException" loses its "Exception" suffix before prettifying and is
                // lower-cased, with spaces turned into hyphens.
                string remoteExceptionName = 
                    PrettyName.GetPrettyName(
                    ex.GetType().Name.Replace("Exception", "").Replace(" ","-")).ToLower();
                // Overwrites the null message set by the chained constructor; the result looks
                // like "text (name)".
                Error[JsonRpc.ERROR_MESSAGE] = ex.Message + " (" + 
                    remoteExceptionName + ")";
        }
        
        /// <summary>
        /// The wrapped error object, as set in the response map
        /// </summary>
        private JsonObject Error {
            get {
                // Always an object, because every constructor goes through the one that creates
                // it.
                return (JsonObject)response[JsonRpc.ERROR];
            }
        }

        /// <summary>
        /// The error code
        /// </summary>
        public int Code {
            get {
                // Safe to unbox as int only because constructors store an int code; a boxed long
                // would fail here.
                return (int)Error[JsonRpc.ERROR_CODE];
            }
        }

        /// <summary>
        /// The error message
        /// </summary>
        public string Message {
            get {
                return (string)Error[JsonRpc.ERROR_MESSAGE];
            }
        }
    }

}
