/*
 * Abstracts an HTTP response: status code and description, cookies, last-modified time, content
 * length and a body stream, released through Close.
 */
using System; 
using System.Net;
using System.IO;
namespace HttpResponses {
	internal interface IHttpResponse {
		HttpStatusCode GetStatusCode();
		string         GetStatusDescription();
		CookieCollection   Cookies
			{ get; }
		DateTime           GetLastModified(); 
		long           GetContentLength();
		Stream         GetResponseStream();
		void           Close();
	}	// interface IHttpResponse
}
