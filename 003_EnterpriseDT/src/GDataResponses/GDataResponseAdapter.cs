/*
 * Presents a GData request as an FtpResponse, reporting a fixed OK status and producing its body
 * by executing the request on demand.
 */
using System;
using System.IO;
using System.Net;

namespace GDataResponses {
    class GDataResponseAdapter : FtpResponse {
        EnterpriseDT.Google.GData.Client.IGDataRequest request;

        public GDataResponseAdapter(EnterpriseDT.Google.GData.Client.IGDataRequest request) {
            this.request = request;
        }

        public HttpStatusCode GetStatusCode()
        {
            return HttpStatusCode.OK;
        }

        public string GetStatusDescription()
        {
            return "OK";
        }

        public long ContentLength
        {
            // The cast throws InvalidCastException unless the request is a concrete GDataRequest.
            get { return ((EnterpriseDT.Google.GData.Client.GDataRequest)request).ContentLength; }
        }

        public DateTime GetLastModified()
        {
            // Callers must handle NotSupportedException here.
            throw new NotSupportedException();
        }

        public CookieCollection Cookies
        {
            get { return new CookieCollection(); }
        }

        public Stream GetResponseStream()
        {
            // Executes the request before returning its stream, and does so again on every call.
            request.Execute();
            return request.GetResponseStream();
        }

        public void Close()
        {
        }
    }
}
