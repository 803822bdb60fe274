using System;

namespace EnterpriseDT.Google.GData.Spreadsheets
{
	/// <summary>
	/// WorksheetFeed represents the atom feed of Worksheets.
	/// It provides AtomEntries which represent individual Worksheets objects.
	/// </summary>
	public class WorksheetFeed : EnterpriseDT.Google.GData.Client.AbstractFeed
	{
		/// <summary>
		/// Constructs a new WorksheetFeed instance to hold event query results.
		/// </summary>
		/// <param name="uriBase">The base URI for this feed.</param>
		/// <param name="iService">Instance of the IService used to communicate with the server.</param>
		public WorksheetFeed(Uri uriBase, EnterpriseDT.Google.GData.Client.IService iService)
			:base(uriBase, iService)
		{
			// Nothing
        }
	
		/// <summary>
		/// Factory method to create a new Worksheet Entry.
		/// Overrides the base CreateFeedEntry() method for AtomFeed.
		/// </summary>
		/// <returns>AtomEntry</returns>
		public override EnterpriseDT.Google.GData.Client.AtomEntry CreateFeedEntry() 
		{
			// The feed calls this factory for each parsed entry, so worksheet entries come back as
			// WorksheetEntry rather than a plain AtomEntry.
			return new WorksheetEntry();
		}
	}
}
