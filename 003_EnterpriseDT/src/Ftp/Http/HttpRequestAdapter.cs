/*
 * Builds and wraps a single HttpWebRequest. The constructor sets the URL, timeout, user agent,
 * optional login, a cookie container and an optional HTTP proxy. For POST it also sets the form
 * content type and writes any form parameters as the request body right away. The other methods
 * adjust the same request or expose it, and GetResponse sends it and wraps the reply in
 * HttpResponse. Setters should be called before GetRequestStream or GetResponse, because those
 * start sending the request.
 */
namespace Ftp.Http {
	using System;
	using System.IO;
	using System.Net;
	using System.Text;
	using System.Collections.Specialized;
	using DFfW1wCakBN161Rq83l;
	using EnterpriseDT.Util.Debug;
	using G3aRnOCmslI77jELuXA;
	using EnterpriseDT.Net.Ftp;
	using EnterpriseDT.Net.Ftp.Http;
	using LHlcZtCOv2tcyWdbyxP;
	using EnterpriseDT.Net.Proxy;

	/// <summary>
	/// Summary description for HTTPRequest.
	/// </summary>
	internal class HttpRequestAdapter : HttpRequestBase {
		private Logger							log = null;
		private HttpWebRequest					request = null;
		
		public HttpRequestAdapter(String url, HttpMethod method, FTPTransferType type, NameValueCollection parms,
			int connectTimeout, string userAgent, string username, string password, 
			CookieCollection cookies, ProxySettings proxySettings) {
			this.log = Logger.GetLogger("HttpRequest");
			
			request = (HttpWebRequest) WebRequest.Create(url);
			request.Timeout = connectTimeout;
			request.UserAgent = userAgent;

			// set transfer type
			if (type == FTPTransferType.BINARY)
				request.ContentType = "application/octet-stream";

			// Credentials are attached only when both the username and password are non-null;
			// otherwise the request carries none.
			if (username != null && password != null) {
				log.Debug("Setting credentials - username=" + username);
				request.Credentials = new NetworkCredential(username, password);	
			}
			
			// cookies
			request.CookieContainer  = new CookieContainer();
			// The container is created even when no cookies are passed in, so cookies set by the
			// server can still be stored on the request.
			if (cookies != null && cookies.Count > 0)
				request.CookieContainer.Add(cookies);

			// set HTTP proxy if needed
			if (proxySettings.ProxyType.Equals(ProxyType.Http)) {
				log.Debug("Setting HTTP proxy");
				// A proxy is set only for the Http proxy type; any other type leaves the request's
				// default proxy in place.
				WebProxy proxy = new WebProxy(proxySettings.ProxyAddress, 
					proxySettings.ProxyPort);

				// give credentials if needed for proxy
				if (proxySettings.UserName != null && 
					proxySettings.Password != null) {
					log.Debug("Setting HTTP proxy credentials");
					NetworkCredential pcred = new NetworkCredential(
						proxySettings.UserName, 
						proxySettings.Password);

					// set all credentials
					CredentialCache pcreds = new CredentialCache();
					// The same credential is registered for the Basic, Digest and NTLM schemes, so
					// whichever scheme the proxy challenges with can be answered.
					pcreds.Add(proxy.Address, "Basic", pcred);
					pcreds.Add(proxy.Address, "Digest", pcred);
					pcreds.Add(proxy.Address, "NTLM", pcred);
					proxy.Credentials = pcreds;
				}
				request.Proxy = proxy;
			}

			// POST method
			if (method == HttpMethod.POST) {
				// set appropriate content type for form data
				request.ContentType = "application/x-www-form-urlencoded";

				// set HTTP method to POST
				request.Method = "POST";

				// write request body if parameters have been added
				if (parms.Count > 0) {
					// The body is written only when there are parameters, and parms must be
					// non-null for a POST.
					string paramString = HttpClient.BuildQueryString(parms);
					log.Debug("POST: " + paramString);

					// ContentLength is the UTF-8 byte count, not the character count: "a=é" is 3
					// characters but 4 bytes.
					byte [] bytes = UTF8Encoding.UTF8.GetBytes(paramString);
					request.ContentLength = bytes.Length;
					using (Stream os = request.GetRequestStream())
						os.Write(bytes, 0, bytes.Length);
				}
			}
		}
	
		public Stream GetRequestStream() {
			return request.GetRequestStream();
		}

		public string GetRequestUri() {
			return request.RequestUri.AbsoluteUri;
		}

		public void SetMethod(string method) {
			request.Method = method;
		}

		public void SetContentLength(long contentLength) {
			request.ContentLength = contentLength;
		}

		/// <summary>
		/// Requests bytes from startPos to the end of the resource (Range: bytes=startPos-), which
		/// lets a transfer resume.
		/// </summary>
		public void ResumeFrom(int startPos) {
			request.AddRange(startPos);
		}

		public IHttpResponse GetResponse() {
			return new HttpResponse((HttpWebResponse)request.GetResponse());
		}
	}
}
