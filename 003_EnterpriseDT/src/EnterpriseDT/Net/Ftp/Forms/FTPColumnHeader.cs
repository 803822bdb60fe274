using System;
using System.Windows.Forms;
using System.ComponentModel;
using EnterpriseDT.Net.Ftp;

namespace EnterpriseDT.Net.Ftp.Forms
{
	/// <summary>
	/// A column header for a FTPFileListView. Ties the visibility
	/// of the column to the Visible property which always returns
	/// the true state by checking the ListView itself.
	/// </summary>
	public class FTPColumnHeader : ColumnHeader
	{
		/// <summary>
		/// What type each column represents.
		/// </summary>
		public enum ColumnType
		{
			Name = 0,
			Size = 1,
			Date = 2
		}

		/// <summary>
		/// A list view the column applies to.
		/// </summary>
		private ListView view;

		/// <summary>
		/// What type this column is (i.e. file name, size or modified date).
		/// </summary>
		private ColumnType type;

		/// <summary>
		/// Creates a new <code>FTPColumnHeader</code>
		/// </summary>
		internal FTPColumnHeader(ListView view, ColumnType type)
		{
			this.view = view;
			this.type = type;
		}

		/// <summary>
		/// If true, this column will be shown in the FTPFileListView.
		/// </summary>
		[DefaultValue(true)]
		public bool Visible 
		{
			// Visibility has no flag of its own; it is whether the header is in the view's
			// columns.
			get { return view.Columns.Contains(this); }
			set 
			{
				// No-op when unchanged, so a header is never added twice or removed when absent.
				if (value != Visible) 
				{
					if (Visible) 
					{
						view.Columns.Remove(this);
					} 
					else 
					{
						// Add appends, so a re-shown column appears last.
						view.Columns.Add(this);
					}
				}
			}
		}

		/// <summary>
		/// The column's type.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		public ColumnType Type 
		{
			get { return type; }
			set { type = value; }
		}

		/// <summary>
		/// The display index of this column.
		/// </summary>
		public new int DisplayIndex 
		{
			get { return base.DisplayIndex; }
			// Clamped to the last valid index, for example 7 becomes 2 with three columns. Ignored
			// while hidden.
			set { if (Visible) base.DisplayIndex = Math.Min(value, view.Columns.Count - 1);}
		}

		/// <summary>
		/// Compares the given FTPFileListItems according to this column.
		/// The sorting order and whether directories precede files can also
		/// be specified.
		/// </summary>
		public int CompareFileItems(FTPFileListItem file1, FTPFileListItem file2, bool ascending, bool dirsPrecedeFiles) 
		{
			switch (this.type) 
			{
				case ColumnType.Name:
					// Only the Name column groups folders apart from files. Date and Size ignore
					// Dir.
					if (file1.FileInfo.Dir == file2.FileInfo.Dir) 
					{
						if (ascending) {
							return string.Compare(file1.FileInfo.Name, file2.FileInfo.Name);
						} 
						else 
						{
							return - string.Compare(file1.FileInfo.Name, file2.FileInfo.Name);
						}
					} 
					else if (dirsPrecedeFiles) 
					{
						// Descending reverses the grouping as well, so folders come first only in
						// ascending order.
						if (file1.FileInfo.Dir && !file2.FileInfo.Dir) 
						{
							return (ascending) ? -1 : 1;
						} 
						else 
						{
							return (ascending) ? 1 : -1;
						}
					} 
					else 
					{
						if (file1.FileInfo.Dir && !file2.FileInfo.Dir) 
						{
							return (ascending) ? 1 : -1;
						} 
						else 
						{
							return (ascending) ? -1 : 1;
						}
					}
				case ColumnType.Date:
					return ascending
						? file1.FileInfo.LastModified.CompareTo(file2.FileInfo.LastModified)
						: file2.FileInfo.LastModified.CompareTo(file1.FileInfo.LastModified);
				case ColumnType.Size:
					// Compared explicitly rather than subtracted. A difference such as
					// 5,000,000,000 does not fit the int result.
					long size1 = file1.FileInfo.Size;
					long size2 = file2.FileInfo.Size;
					return (ascending)
						? (size1 < size2) ? -1 : ((size1 > size2) ? 1 : 0)
						: (size1 < size2) ? 1 : ((size1 > size2) ? -1 : 0);
				default:
					// An unknown type makes all items compare equal.
					return 0;
			}
		}

		/// <summary>
		/// Returns the column's text.
		/// </summary>
		public override string ToString() 
		{
			return Text;
		}
	}
}
