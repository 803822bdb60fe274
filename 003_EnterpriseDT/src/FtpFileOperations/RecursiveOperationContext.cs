/*
 * Holds entries, a file factory, a callback and directories as plain public fields, with no
 * checks.
 */
using System.Collections;

using EnterpriseDT.Net.Ftp;


namespace FtpFileOperations
{
	internal class RecursiveOperationContext
	{
		public ArrayList Entries;
		public FTPFileFactory FileFactory;
		public FTPFileCallback Callback;
		public ArrayList Directories;
	}
}
