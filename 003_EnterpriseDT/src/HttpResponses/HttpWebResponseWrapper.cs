/*
 * Adapts a System.Net HttpWebResponse to the IHttpResponse interface, forwarding each call
 * directly to the wrapped response.
 */
using System;
using System.Net;
using System.IO;
using HttpCommon;

namespace HttpResponses {

	internal class HttpWebResponseWrapper : IHttpResponse {
		private HttpWebResponse response;

		public HttpWebResponseWrapper(HttpWebResponse response) {
			this.response = response;
		}

		public HttpStatusCode GetStatusCode() {
			return response.StatusCode;
		}

		public string GetStatusDescription() {
			return response.StatusDescription;
		}

		public CookieCollection Cookies {
			get {
				return response.Cookies;
			}
		}

		public DateTime GetLastModified() {
			return response.LastModified;
		}

		/// <summary>
		/// HttpWebResponse reports -1 here when the server sends no Content-Length header.
		/// </summary>
		public long GetContentLength() {
			return response.ContentLength;
		}

		public Stream GetResponseStream() {
			return response.GetResponseStream();
		}

		public void Close() {
			response.Close();
		}
	}
}
