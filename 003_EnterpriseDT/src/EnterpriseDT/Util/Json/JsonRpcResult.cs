namespace EnterpriseDT.Util.Json {
    /// <summary>
    /// Implementation of JSON-RPC result
    /// </summary>
    public class JsonRpcResult : JsonRpcResponse {

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="id">the id of the request this is a response to</param>
        /// <param name="value">the response value (may be null)</param>        
        public JsonRpcResult(int id, object value) : base(id) {
            // set the result member instead
            response[JsonRpc.RESULT] = value;
        }

        /// <summary>
        /// Alternative constructor for default response. Allows
        /// id of request to be set separately
        /// </summary>
        /// <param name="value">the response value (may be null)</param>
        public JsonRpcResult(object value) : this(0, value) {
        }

        /// <summary>
        /// Alternative constructor for null response
        /// </summary>
        public JsonRpcResult() : this(0, null) {
        }
    }

}
