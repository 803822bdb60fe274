namespace EnterpriseDT.Util.Json {
    /// <summary>
    /// Base class for a JSON-RPC response
    /// </summary>
    public abstract class JsonRpcResponse {

        /// <summary>
        /// The JSON-RPC response as a Map. Concrete subclasses
        /// must set the result or the error members themselves
        /// as appropriate to the response
        /// </summary>
        protected JsonObject response;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="id">the id of the request this is a response to</param>
        protected JsonRpcResponse(int id) {
            // Every response carries the id, including 0 from the default constructors, which
            // callers can overwrite later.
            response = new JsonObject();
            response["id"] = id;
        }

        /// <summary>
        /// Returns a JSON-serialized representation of this response.
        /// </summary>
        public override string ToString() {
            // Serializes the whole map, so whatever members subclasses set appear in the output,
            // null values included.
            return JsonSerializer.SerializeObject(response);
        }       
    }
}
