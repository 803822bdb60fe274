/*
 * Adapts an IFileTransferClient to the operations that AbstractRecursiveOperations declares, so
 * code written against that base class runs on whichever client the constructor receives. Each
 * override passes its arguments straight to one client call, and all but GetCurrentDirectory log
 * the call at debug level first. The working directory is the client's own state:
 * ChangeWorkingDirectory and ChangeWorkingDirectoryUp move it, and GetDirectoryListing passes no
 * directory name, unlike GetDirectoryDetails.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Util.Debug;


namespace FtpClientOperations
{
	/// <summary>
	/// class providing client implementations of recursive FTP
	/// operations
	/// </summary>
	internal class ClientFileOperations : AbstractRecursiveOperations
	{
		private static Logger logger = Logger.GetLogger("ClientRecursiveOperations");
		/// <summary>
		/// Kept for the object's lifetime and never null-checked, so a null client fails on the
		/// first call rather than in the constructor.
		/// </summary>
		private IFileTransferClient iftclient;

		internal ClientFileOperations(IFileTransferClient iftclient)
		{
			this.iftclient = iftclient;
		}

		internal override string GetCurrentDirectory()
		{
			return iftclient.Pwd();
		}

		internal override FTPFile[] GetDirectoryDetails(string dir_name)
		{
			logger.Debug("ClientDirDetails(" + dir_name + ")");
			return iftclient.DirDetails(dir_name);
		}

		internal override string[] GetDirectoryListing()
		{
			logger.Debug("ClientDir()");
			return iftclient.Dir();
		}

		/// <summary>
		/// Reads and writes the client's own setting, so a value set here is shared with any other
		/// code using the same client.
		/// </summary>
		internal override FTPTransferType TransferType
		{
			get	{ return iftclient.TransferType; }
			set { iftclient.TransferType = value; }
		}

		internal override void ChangeWorkingDirectoryUp()
		{
			logger.Debug("ChangeWorkingDirectoryUp()");
			iftclient.CdUp();
		}

		internal override void ChangeWorkingDirectory(string path)
		{
			logger.Debug("ChangeWorkingDirectory(" + path + ")");
			iftclient.ChDir(path);
		}

		internal override void DeleteFile(string path)
		{
			logger.Debug("DeleteFile(" + path + ")");
			iftclient.Delete(path);
		}

		internal override void DeleteDirectory(string path)
		{
			logger.Debug("DeleteDirectory(" + path + ")");
			iftclient.RmDir(path);
		}

		internal override void CreateDirectory(string path)
		{
			logger.Debug("CreateDirectory(" + path + ")");
			iftclient.MkDir(path);
		}

		internal override void DownloadFile(string remote, string local)
		{
			logger.Debug("DownloadFile(" + remote + "," + local + ")");
			iftclient.Get(remote, local);
		}

		internal override void UploadFile(string local, string remote)
		{
			logger.Debug("UploadFile(" + local + "," + remote + ")");
			iftclient.Put(local, remote);
		}
	}
}
