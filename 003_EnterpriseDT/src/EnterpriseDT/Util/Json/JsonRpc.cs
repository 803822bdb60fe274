using System;

namespace EnterpriseDT.Util.Json {

    /// <summary>
    /// Support for JSON-RPC protocol (<a href="http://json-rpc.org">http://json-rpc.org</a>/)
    /// </summary>
    /// <remarks>
    /// JSON-RPC protocol.
    /// </remarks>
    public class JsonRpc {
  
        /// <summary>
        /// Method key name
        /// </summary>
        public const string METHOD = "method";

        /// <summary>
        /// ID key name
        /// </summary>
        public const string ID = "id";

        /// <summary>
        /// Params key name
        /// </summary>
        public const string PARAMS = "params";

        /// <summary>
        /// Version key name
        /// </summary>
        public const string VERSION = "version";

        /// <summary>
        /// JSON-RPC key name
        /// </summary>
        public const string JSONRPC = "jsonrpc";

        /// <summary>
        /// Result key name
        /// </summary>
        public const string RESULT = "result";

        /// <summary>
        /// Error key name
        /// </summary>
        public const string ERROR = "error";

        /// <summary>
        /// Error code key name
        /// </summary>
        public const string ERROR_CODE = "code";

        /// <summary>
        /// Error message key name
        /// </summary>
        public const string ERROR_MESSAGE = "message";

        /// <summary>
        /// Error data key name
        /// </summary>
        public const string ERROR_DATA = "data";

        /// <summary>
        /// Supported version number
        /// </summary>
        public const string VERSION_NUMBER = "2.0";

        /// <summary>
        /// Unmarshalls a JSON-RPC response and returns the
        /// result of the method, or throws an exception to
        /// wrap any error
        /// </summary>
        /// <param name="json">json-rpc response to unmarshall</param>   
        /// <exception cref="JsonRpcRemoteException">if an error is
        /// set in the response</exception>
        /// <exception cref="JsonRpcException">if an error in the
        /// protocol is encountered</exception>
        public static Object Unmarshall(string json) {
            // The second argument is passed as true; its meaning depends on JsonSerializer, so
            // keep it when changing the parse call.
            object response = JsonSerializer.DeserializeObject(json, true);
            // Arrays, strings, numbers and null all count as protocol errors here, so batch
            // responses are not supported by this method.
            if (!(response is JsonObject)) {
                throw new JsonRpcProtocolException("Invalid JSON-RPC response - not object", json);
            }
            JsonObject respObj = (JsonObject)response;

            // if the value is set it's success!
            if (respObj.ContainsKey(RESULT)) {
                // A present "result" wins even if "error" is also set, and a result of null is
                // still returned as success rather than treated as missing.
                return respObj[RESULT];
            }

            // check for error
            if (respObj.ContainsKey(ERROR)) {
                // A non-object "error" value makes this cast throw InvalidCastException instead of
                // a JsonRpcProtocolException.
                JsonObject error = (JsonObject)respObj[ERROR];

                // must contain a message
                if (!error.ContainsKey(ERROR_MESSAGE) || 
                     !(error[ERROR_MESSAGE] is string)) {
                    // Message is mandatory and must be a string; a numeric or null message is
                    // rejected as a protocol error.
                    throw new JsonRpcProtocolException("Invalid JSON-RPC response - no error-message", json);
                }

                // return error code if set
                Object codeObj = error.ContainsKey(ERROR_CODE) ? 
                    error[ERROR_CODE] : null;
                // Only a long code is accepted; a missing or non-integer code becomes -1. Values
                // outside the int range wrap on the cast, so 4294967297 becomes 1.
                int code = (codeObj is long) ? (int)(long)codeObj : -1;

                // throw exception
                throw new JsonRpcRemoteException((string)error[ERROR_MESSAGE], code);
            }

            // protocol issue
            else {
                // Neither member present means the response cannot be interpreted, so the raw json
                // is kept on the exception for diagnosis.
                throw new JsonRpcProtocolException("Invalid JSON-RPC response - no result or error", json);
            }
        }
    }

    /// <summary>
    /// An exception relating to the JSON-RPC protocol, be it
    /// local or remote.
    /// </summary>   
    public class JsonRpcException : Exception {

        /// <summary>
        /// Constructor which accepts a textual description
        /// </summary>
        /// <param name="message">textual description of 
        /// problem</param>        
        public JsonRpcException(string message) : 
            base(message) {
            
        }
    }

    /// <summary>
    /// An exception in the JSON-RPC protocol which did not relate
    /// to any serialization problem. Generally this is a valid 
    /// response that contains an error
    /// </summary>   
    public class JsonRpcRemoteException : JsonRpcException {
        
        private int code;

        /// <summary>
        /// Constructor accepting a detailed textual description
        /// and error code
        /// </summary>
        /// <param name="message">detailed textual description</param>
        /// <param name="code">error code</param>        
        public JsonRpcRemoteException(string message, int code) : 
            base(message) {
                // Holds -1 when the remote response carried no integer code.
                this.code = code;
        }

        /// <summary>
        /// The remote error code that was received, if any
        /// </summary>
        public int Code {
            get {
                return code;
            }
        }
    }

    /// <summary>
    /// An exception relating to the JSON-RPC protocol, indicating
    /// a problem with the underlying serialization/deserialization
    /// of the messages, or with the invocation process. 
    /// </summary>   
    public class JsonRpcProtocolException : JsonRpcException {
        private string response;

        /// <summary>
        /// Constructor accepting a detailed textual description
        /// </summary>
        /// <param name="message">detailed textual description</param>
        /// <param name="response">the raw protocol response</param>
        public JsonRpcProtocolException(string message, string response) : 
            base(message) {
                // May be the unparsed text of a response that was not even an object.
                this.response = response;
        }

        /// <summary>
        /// The raw protocol response, if any
        /// </summary>
        public string Response {
            get {
                return response;
            }
        }
    }
}
