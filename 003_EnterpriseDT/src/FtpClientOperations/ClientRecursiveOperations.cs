/*
 * Adapts an IFileTransferClient to the AbstractRecursiveOperations contract so recursive logic can
 * run against a live client. Each override forwards to exactly one client call, and all of them
 * except GetWorkingDirectory and TransferType write a debug log entry first. The class keeps no
 * state of its own beyond the wrapped client. The working directory and transfer type therefore
 * live on that client, so the order in which callers change directory, list and transfer decides
 * what each call acts on.
 */
using System;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Util.Debug;

namespace FtpClientOperations
{
    /// <summary>
    /// For internal use.
    /// <para>
    /// Ftp client that is used for remote recursive operations.
    /// </para>
    /// </summary>
    /// <exclude/>
    internal class ClientRecursiveOperations : AbstractRecursiveOperations
    {
        private static Logger logger = Logger.GetLogger("ClientRecursiveOperations");
        /// <summary>
        /// Every operation delegates to this client, so its current directory and transfer mode are
        /// shared by all callers of this instance.
        /// </summary>
        private IFileTransferClient client;

        internal ClientRecursiveOperations(IFileTransferClient client) : base()
        {
            this.client = client;
        }

        internal override String GetWorkingDirectory()
        {
            return client.Pwd();
        }

        internal override FTPFile[] ListDetails(String path)
        {
            logger.Debug("ClientDirDetails(" + path + ")");
            return client.DirDetails(path);
        }

        /// <summary>
        /// Takes no path, so the names returned are those of whatever directory the client is in,
        /// as left by earlier ChangeWorkingDirectory or ChangeWorkingDirectoryUp calls.
        /// </summary>
        internal override String[] ListNames()
        {
            logger.Debug("ClientDir()");
            return client.Dir();
        }

        /// <summary>
        /// Reads and writes go straight through to the client, so setting this changes the mode for
        /// every later transfer made with that client.
        /// </summary>
        internal override FTPTransferType TransferType
        {
            get
            {
                return client.TransferType;
            }

            set
            {
                client.TransferType = value;
            }
        }

        internal override void ChangeWorkingDirectoryUp()
        {
            logger.Debug("ChangeWorkingDirectoryUp()");
            client.CdUp();
        }

        internal override void ChangeWorkingDirectory(String path)
        {
            logger.Debug("ChangeWorkingDirectory(" + path + ")");
            client.ChDir(path);
        }

        internal override void DeleteFile(String path)
        {
            logger.Debug("DeleteFile(" + path + ")");
            client.Delete(path);
        }

        internal override void DeleteDirectory(String path)
        {
            logger.Debug("DeleteDirectory(" + path + ")");
            client.RmDir(path);
        }

        internal override void CreateDirectory(String path)
        {
            logger.Debug("CreateDirectory(" + path + ")");
            client.MkDir(path);
        }

        /// <summary>
        /// The local path comes first and the remote path second; both are handed to Get in that
        /// same order without changes.
        /// </summary>
        internal override void DownloadFile(String localPath, String remotePath)
        {
            logger.Debug("DownloadFile(" + localPath + "," + remotePath + ")");
            client.Get(localPath, remotePath);
        }

        internal override void UploadFile(String localPath, String remotePath)
        {
            logger.Debug("UploadFile(" + localPath + "," + remotePath + ")");
            client.Put(localPath, remotePath);
        }
    }
}
