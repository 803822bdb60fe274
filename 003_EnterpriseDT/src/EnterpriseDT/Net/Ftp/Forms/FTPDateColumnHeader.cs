using System.Windows.Forms;
using System.ComponentModel;

namespace EnterpriseDT.Net.Ftp.Forms
{
	/// <summary>
	/// A column header for date information based on FTPColumnHeader.
	/// </summary>
	public class FTPDateColumnHeader : FTPColumnHeader
	{
		/// <summary>
		/// The format string used for the date column.
		/// </summary>
		private string format = "g";

		/// <summary>
		/// Creates a new <code>FTPDateColumnHeader</code>
		/// </summary>
		internal FTPDateColumnHeader(ListView view, ColumnType type)
			: base(view, type)
		{
		}

		/// <summary>
		/// The format string used for the date column. Uses the CurrentCulture
		/// format provider.
		/// </summary>
		[DefaultValue("g")]
		public string Format 
		{
			get { return format; }
			// Not checked here. An invalid pattern throws FormatException when an item's date text
			// is built.
			set { format = value; }
		}
	}
}
