using System;

using EnterpriseDT.Util;

namespace EnterpriseDT.Net.Ftp
{
    /// <summary> Class describing a directory listing that has just been parsed.
    /// 
    /// </summary>
    public class FTPDirectoryListEventArgs : FTPEventArgs
        {
        /// <summary>
        /// Leaves _fileInfos and _exception null, so events built this way report a null FileInfos
        /// and a true Succeeded.
        /// </summary>
        internal FTPDirectoryListEventArgs(string dirPath)
            {
            this._dirPath = dirPath;
            }
			
        internal FTPDirectoryListEventArgs(string dirPath, FTPFile[] files, Exception ex)
            {
            this._dirPath = dirPath;
            this._fileInfos = files;
            // Files and exception are stored exactly as given, and nothing here stops both from
            // being set.
            this._exception = ex;
            }
        /// <summary>   
        ///  Array of directory entries.
        /// </summary> 
        public FTPFile[] FileInfos
            {
            get
                {
                return _fileInfos;
                }
            }
			
        /// <summary>   
        ///  Full path name for directory to list.
        ///  
        ///  This property is obsolete because it contains potentially
        ///  ambiguous data (sometimes the directory name, sometimes
        ///  the whole directory path)
        /// 
        /// </summary> 
        [Obsolete("Use DirectoryName or DirectoryPath")]
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        public string Directory
            {
            get
                {
                // Returns the same stored value as DirectoryPath.
                return(_dirPath);
                }
            }

        /// <summary>   
        /// Just the directory name itself (not the full path.
        ///   
        /// </summary> 
        public string DirectoryName
            {
            get
                {
                // Computed from _dirPath on every read; nothing is cached.
                return(PathUtil.GetFileName(_dirPath));
                }
            }

        /// <summary>   
        /// Full directory path name.
        /// 
        /// </summary> 
        public string DirectoryPath
            {
            get
                {
                return(_dirPath);
                }
            }

        /// <summary>
        ///     Determines whether the directory listing was successfully listed.  If it
        ///     was not successul, then the Exception property will be non-null.
        /// 
        /// </summary>
        public bool Succeeded 
            {
            get
                {
                // Depends only on _exception, not on whether any files were listed. A null or
                // empty FileInfos can still count as succeeded.
                return(_exception == null);
                }
            }
            
        /// <summary>
        ///     If the listing was not sucessfully obtained, this property
        ///     will be populated with an appropriate exception.
        /// 
        /// </summary>
        public Exception Exception
            {
            get
                {
                return(_exception);
                }
            }

        private string      _dirPath;
        private FTPFile[]   _fileInfos;
        private Exception   _exception;
        }
}
