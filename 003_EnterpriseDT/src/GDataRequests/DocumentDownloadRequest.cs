using System;
using System.IO;
using EnterpriseDT.Google.GData.Client;
using EnterpriseDT.Google.GData.Documents;
using GDataResponses;

namespace GDataRequests
{
	/// <summary>
	/// Request used to download a Google document.
	/// </summary>
	internal class DocumentDownloadRequest : FtpRequests.FtpRequest
	{
		/// <summary>
		/// Interface for building service requests.
		/// </summary>
		private IGDataRequest docsRequest;
		/// <summary>
		/// The doc entry.
		/// </summary>
		private DocumentEntry entry;

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="docsRequest">The underlying service request.</param>
		/// <param name="entry">The document being requested.</param>
		public DocumentDownloadRequest(IGDataRequest docsRequest, DocumentEntry entry) : base()
		{
			// The request is prepared with the export format already in the URI.
			this.docsRequest = docsRequest;
			this.entry = entry;
		}

		/// <summary>
		/// The requested URI.
		/// </summary>
		/// <returns>The URI of the document entry.</returns>
		public string GetContentUri()
		{
			// This is the self URI of the entry, not the export URI the request fetches.
			return entry.SelfUri.Content;
		}

		/// <summary>
		/// Setting the requested URI is ignored.
		/// </summary>
		/// <param name="uri">Ignored.</param>
		public void SetContentUri(string uri)
		{
		}

		/// <summary>
		/// Setting the buffer size is ignored.
		/// </summary>
		/// <param name="size">Ignored.</param>
		public void SetBufferSize(int size)
		{
		}

		/// <summary>
		/// Content length cannot be set.
		/// </summary>
		public long ContentLength 
		{ 
			// Downloads have no request body, so a length cannot be set.
			set { throw new NotSupportedException("Content length"); }
		}

		/// <summary>
		/// Obtains a request stream for write operations.
		/// </summary>
		/// <returns>The request stream.</returns>
		public Stream GetRequestStream()
		{
			return docsRequest.GetRequestStream();
		}

		/// <summary>
		/// Obtains a response from the Google Docs server.
		/// </summary>
		/// <returns>The response.</returns>
		public FtpResponses.FtpResponse GetResponse()
		{
			// The adapter wraps the request; no network call is made here.
			return new GDataResponseAdapter(docsRequest);
		}
	}
}
