/*
 * A simple attribute named writersCanInvite, with the docs prefix and namespace URI fixed by the
 * constructor.
 */
using EnterpriseDT.Google.GData.Extensions;

namespace EnterpriseDT.Google.GData.Documents
{
	public class WritersCanInvite : SimpleAttribute
	{
		public WritersCanInvite()
			: base("writersCanInvite", "docs", "http://schemas.google.com/docs/2007")
		{
		}
	}
}
