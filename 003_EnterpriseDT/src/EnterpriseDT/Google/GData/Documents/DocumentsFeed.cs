/*
 * A feed built on AbstractFeed that hands the parser a DocumentEntry for each new entry and leaves
 * extension elements to the base handling.
 */
using System;
using EnterpriseDT.Google.GData.Client;

namespace EnterpriseDT.Google.GData.Documents
{
	public class DocumentsFeed : AbstractFeed
	{
        public DocumentsFeed(Uri uriBase, IService iService)
			: base(uriBase, iService)
		{
		}

		/// <summary>
		/// <see cref="EnterpriseDT.Google.GData.Client.AbstractFeed.CreateFeedEntry"/>
		/// </summary>
		public override AtomEntry CreateFeedEntry()
		{
			// Each call returns a fresh DocumentEntry instance.
			return new DocumentEntry();
		}

		/// <summary>
		/// <see cref="EnterpriseDT.Google.GData.Client.AbstractFeed.HandleExtensionElements"/>
		/// </summary>
		protected override void HandleExtensionElements(ExtensionElementEventArgs e, AtomFeedParser parser)
		{
			// The override only forwards to the base and adds no handling of its own.
			base.HandleExtensionElements (e, parser);
		}
	}
}
