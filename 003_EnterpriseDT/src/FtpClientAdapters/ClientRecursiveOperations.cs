/*
 * Adapts an IFileTransferClient to the AbstractRecursiveOperations contract by forwarding every
 * override to the matching client method, logging most calls at debug level first.
 */
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Util.Debug;

namespace FtpClientAdapters {
	internal class ClientRecursiveOperations : AbstractRecursiveOperations {
		private static Logger logger = Logger.GetLogger("ClientRecursiveOperations");

		/// <summary>
		/// Shared by all members; its current directory and transfer type persist between calls, so
		/// the order of directory changes matters to later relative names.
		/// </summary>
		private IFileTransferClient client;

		internal ClientRecursiveOperations(IFileTransferClient client) {
			this.client = client;
		}

		internal override string GetWorkingDirectory() {
			return client.Pwd();
		}

		internal override FTPFile[] GetDirectoryDetails(string dirname) {
			logger.Debug("ClientDirDetails(" + dirname + ")");
			return client.DirDetails(dirname);
		}

		/// <summary>
		/// Takes no directory name, so what it lists depends on the client's current working
		/// directory.
		/// </summary>
		internal override string[] GetDirectoryListing() {
			logger.Debug("ClientDir()");
			return client.Dir();
		}

		/// <summary>
		/// Not logged; a value set here stays on the client for later transfers.
		/// </summary>
		internal override FTPTransferType TransferType {
			get { return client.TransferType; }
			set { client.TransferType = value;}
		}

		internal override void ChangeWorkingDirectoryUp() {
			logger.Debug("ChangeWorkingDirectoryUp()");
			client.CdUp();
		}

		internal override void ChangeWorkingDirectory(string dirname) {
			logger.Debug("ChangeWorkingDirectory(" + dirname + ")");
			client.ChDir(dirname);
		}

		internal override void DeleteFile(string filename) {
			logger.Debug("DeleteFile(" + filename + ")");
			client.Delete(filename);
		}

		internal override void DeleteDirectory(string dirname) {
			logger.Debug("DeleteDirectory(" + dirname + ")");
			client.RmDir(dirname);
		}

		internal override void CreateDirectory(string dirname) {
			logger.Debug("CreateDirectory(" + dirname + ")");
			client.MkDir(dirname);
		}

		/// <summary>
		/// Argument order is remote then local, matching Get, while UploadFile takes local then
		/// remote, matching Put.
		/// </summary>
		internal override void DownloadFile(string remote, string local) {
			logger.Debug("DownloadFile(" + remote + "," + local + ")");
			client.Get(remote, local);
		}

		internal override void UploadFile(string local, string remote) {
			logger.Debug("UploadFile(" + local + "," + remote + ")");
			client.Put(local, remote);
		}

	}
}
