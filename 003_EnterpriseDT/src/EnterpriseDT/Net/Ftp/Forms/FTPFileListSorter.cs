using System.Collections;
using System.ComponentModel;

namespace EnterpriseDT.Net.Ftp.Forms
{
	/// <summary>
	/// A comparer class for sorting lists of FTPFileListItem objects.
	/// </summary>
	public class FTPFileListSorter : IComparer
	{
		/// <summary>
		/// Must be set before Compare runs, since Compare calls into it directly.
		/// </summary>
		private FTPColumnHeader column;

		private bool ascending = true;

		private bool dirsPrecedeFiles = true;

		/// <summary>
		/// Creates a new sorter of FTPFileListItems using the given column
		/// header.
		/// </summary>
		internal FTPFileListSorter(FTPColumnHeader column)
		{
			this.column = column;
		}

		/// <summary>
		/// The column header that will be used for sorting.
		/// </summary>
		public FTPColumnHeader SortColumn 
		{
			get { return column; }
			// Setting this, Ascending or DirsPrecedeFiles does not reorder anything itself. The
			// change applies from the next sort.
			set { column = value; }
		}

		/// <summary>
		/// If true, file sortings are in ascending order. The default is
		/// <code>true</code>.
		/// </summary>
		[DefaultValue(true)]
		public bool Ascending 
		{
			get { return ascending; }
			set { ascending = value; }
		}

		/// <summary>
		/// If true, directories will be shown before files in the given
		/// sort order. The default is <code>true</code>.
		/// </summary>
		[DefaultValue(true)]
		public bool DirsPrecedeFiles 
		{
			get { return dirsPrecedeFiles; }
			set { dirsPrecedeFiles = value; }
		}

		/// <summary>
		/// Compares the two given object (which must be FTPFileListItem
		/// objects) according to the current column header, the current sorting
		/// order and whether directories take precedence over files.
		/// </summary>
		public int Compare(object obj1, object obj2) 
		{
			// Both arguments must be FTPFileListItem, or the cast throws InvalidCastException.
			return column.CompareFileItems((FTPFileListItem) obj1, (FTPFileListItem) obj2, ascending, dirsPrecedeFiles);
		}
	}
}
