using System;
using System.Collections.Specialized;
using System.IO;
using System.Net;
using HttpResponses;
using EnterpriseDT.Net.Ftp.Http;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Proxy;
using Ftp.Transfers;
using EnterpriseDT.Util.Debug;
using HttpCommon;

namespace HttpRequests {

	internal class HttpWebRequestWrapper : IFtpTransferChannel {
		/// <summary>
		/// We currently rely upon .NET's HttpWebRequest for performing the actual HTTP communication
		/// </summary>
		private HttpWebRequest request;

		/// <summary>
		/// Debugging
		/// </summary>
		private Logger log = Logger.GetLogger("HttpRequest");

		/// <summary>
		/// Wraps HttpWebRequest so the transfer layer sees an IFtpTransferChannel. For POST with
		/// parameters the body is written here, so the request stream is already used and closed
		/// once construction returns.
		/// </summary>
		public HttpWebRequestWrapper(string url, HttpMethod method, FTPTransferType transferType, NameValueCollection postParams, int timeout, string userAgent, string userName, string password, CookieCollection cookies, ProxySettings proxySettings) {
			request = (HttpWebRequest)System.Net.HttpWebRequest.Create(url);
			request.Timeout = timeout;
			request.UserAgent = userAgent;
			if (transferType == FTPTransferType.BINARY) {
				//set to the same as browsers (doesn't really need setting at all)
				request.ContentType = "application/octet-stream";
			}
			// Credentials are set only when both user name and password are non-null; either one
			// null means no credentials.
			if (userName != null && password != null) {
				log.Debug("Setting credentials - username=" + userName);
				request.Credentials = new NetworkCredential(userName, password);
			}
			// A fresh container is always attached, so response cookies are collected even when
			// none were passed in.
			request.CookieContainer = new CookieContainer();
			if (cookies != null && cookies.Count > 0)
				request.CookieContainer.Add(cookies);

			// set up proxy (if necessary)
			if (proxySettings.ProxyType.Equals(ProxyType.Http)) {
				log.Debug("Setting HTTP proxy");
				WebProxy proxy = new WebProxy(proxySettings.ProxyAddress, proxySettings.ProxyPort);
				if (proxySettings.UserName != null && proxySettings.Password != null) {
					log.Debug("Setting HTTP proxy credentials");
					//proxy username and password specified
					NetworkCredential proxyCredential = new NetworkCredential(proxySettings.UserName, proxySettings.Password);
					//since we don't know what scheme to expect the proxy to use, support all that are possible - best guess
					CredentialCache credentialCache = new CredentialCache();
					// The same credential is registered for Basic, Digest and NTLM so whichever
					// scheme the proxy asks for can be answered.
					credentialCache.Add(proxy.Address, "Basic", proxyCredential);
					credentialCache.Add(proxy.Address, "Digest", proxyCredential);
					credentialCache.Add(proxy.Address, "NTLM", proxyCredential);
					proxy.Credentials = credentialCache;
				}
				request.Proxy = proxy;
			}

			// check for POST
			if (method == HttpMethod.POST) {
				// This overrides the octet-stream content type set for binary transfers.
				request.ContentType = "application/x-www-form-urlencoded";
				request.Method = "POST";
				// With no parameters no body is written and ContentLength is left unset.
				if (postParams.Count > 0) {
					// Get stream and write post params to it
					string postData = HttpClient.BuildQueryString(postParams);
					log.Debug("POST: " + postParams.Count + " parameter(s)");
					// ContentLength must be the UTF-8 byte count, not the string length, and must
					// be set before the request stream is opened.
					byte[] postBytes = System.Text.Encoding.UTF8.GetBytes(postData);
					request.ContentLength = postBytes.Length;
					using (Stream requestStream = request.GetRequestStream()) {
						requestStream.Write(postBytes, 0, postBytes.Length);
					}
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

		public void SetContentLength(long length) {
			request.ContentLength = length;
		}

		/// <summary>
		/// Asks the server for the resource from this byte offset to the end, used to resume a
		/// transfer.
		/// </summary>
		public void AddRange(int range) {
			request.AddRange(range);
		}

		public IHttpResponse GetResponse() {
			return new HttpWebResponseWrapper((HttpWebResponse)request.GetResponse());
		}		
	}
}
