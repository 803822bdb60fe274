using System;
using System.Windows.Forms;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Util;

namespace EnterpriseDT.Net.Ftp.Forms
{
	/// <summary>
	/// A list item with extra properties specific to FTP files.
	/// </summary>
	public class FTPFileListItem : ListViewItem
	{
		/// <summary>
		/// Shared with the caller, so the date conversion below changes this same object.
		/// </summary>
		private FTPFile	file;

		/// <summary>
		/// Kept so the property setters can find which sub-item holds each kind of value.
		/// </summary>
		private ListView.ColumnHeaderCollection columns;

		/// <summary>
		/// Creates a new list item for the given file using
		/// the given column headers to determine what
		/// information to show.
		/// </summary>
		protected internal FTPFileListItem(FTPFile file, ListView.ColumnHeaderCollection columns)
			: this(file, columns, -1)
		{
		}

		/// <summary>
		/// Creates a new list item for the given file using
		/// the given column headers to determine what
		/// information to show, and the given image index
		/// to determine what icon to display.
		/// </summary>
		protected internal FTPFileListItem(FTPFile file, ListView.ColumnHeaderCollection columns, int imageIndex) 
		{
			// Set up fields
			this.file = file;
			this.columns = columns;

			// Convert to local dates
			if (file.LastModified.Kind == DateTimeKind.Utc)
			{
				// Converts in place. The result has Local kind, so building a second item from the
				// same file does not shift the time again.
				file.LastModified = file.LastModified.ToLocalTime();
			}

			// Loop through the columns adding the corresponding
			// information from the given FTPFile.
			foreach (FTPColumnHeader c in columns)
			{
				switch (c.Type)
				{
					case FTPColumnHeader.ColumnType.Name:
						AddSubItemText(file.Name);
						break;
					case FTPColumnHeader.ColumnType.Date:
						// DateTime.MinValue is treated as an unknown date and shown as "-".
						if (file.LastModified != DateTime.MinValue)
							AddSubItemText(file.LastModified.ToString(((FTPDateColumnHeader) c).Format));
						else
							AddSubItemText("-");
						break;
					case FTPColumnHeader.ColumnType.Size:
						// Folders and links show an empty size cell. The Size setter applies the
						// same rule.
						AddSubItemText((file.Dir || file.Link) ? "" : ByteSizeFormatter.Format(file.Size));
						break;
				}
			}

			// Set the icon - a specific value given as a parameter, or
			// one based on whether it is a file, directory or link.

			if (imageIndex >= 0) 
			{
				this.ImageIndex = imageIndex;
			} 
			else if (file.Dir) 
			{
				// Icon indices depend on the image list order: 0 folder, 1 file, 2 link. Dir is
				// tested first, so a folder that is also a link gets the folder icon.
				this.ImageIndex = 0;
			} 
			else if (file.Link) 
			{
				this.ImageIndex = 2;
			}
			else
			{
				this.ImageIndex = 1;
			}
		}

		/// <summary>
		/// Adds the given text to the item. Checks if the item has any text set already,
		/// in which case a subitem is created.
		/// </summary>
		private void AddSubItemText(string text)
		{
			// Text is sub-item 0, so the first value fills it and later values are appended. This
			// keeps each sub-item position in step with its column position.
			if (this.Text == null || this.Text.Length == 0) 
			{
				this.Text = text;
			} 
			else 
			{
				SubItems.Add(text);
			}
		}

		/// <summary>
		/// Returns the specified type's column index in this item.
		/// </summary>
		private int GetColumnIndex(FTPColumnHeader.ColumnType type)
		{
			// Returns the position in the column collection, or -1 when no column of that type is
			// present.
			int index = 0;
			foreach (object t in columns) 
			{
				if (((FTPColumnHeader)t).Type == type) 
				{
					return index;
				}
				index++;
			}
			return -1;
		}

		/// <summary>
		/// Returns the underlying file object.
		/// </summary>
		public FTPFile FileInfo 
		{
			get { return file; }
		}

		/// <summary>
		/// The file name. Also updates the list item if changed.
		/// </summary>
		public string FileName {
			get { return file.Name; }
			set {
				file.Name = value;
				SubItems[GetColumnIndex(FTPColumnHeader.ColumnType.Name)].Text = value;
			}
		}

		/// <summary>
		/// The file size in bytes. Also updates the list item if changed.
		/// </summary>
		public long Size {
			get { return file.Size; }
			set {
				file.Size = value;
				SubItems[GetColumnIndex(FTPColumnHeader.ColumnType.Size)].Text = (file.Dir || file.Link) ? "" : ByteSizeFormatter.Format(file.Size);
			}
		}

		/// <summary>
		/// The time the file was last modified. Also updates the list item if changed.
		/// </summary>
		public DateTime ModifiedTime {
			get { return file.LastModified; }
			set {
				file.LastModified = value;
				int i = GetColumnIndex(FTPColumnHeader.ColumnType.Date);
				// The Date column is expected to be an FTPDateColumnHeader for its Format.
				FTPDateColumnHeader dh = (FTPDateColumnHeader) columns[i];
				SubItems[i].Text = file.LastModified.ToString(dh.Format);
			}
		}
	}
}
