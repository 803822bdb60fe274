// Missing core of 003, written from its callers (FTPDirectoryListEventArgs): EnterpriseDT.Util.PathUtil,
// the helpers for remote paths, which use '/' whatever the local system. Only the member the files in
// the build call.
using System;

namespace EnterpriseDT.Util
{
    public class PathUtil
    {
        /// <summary>The last part of a remote path: "/a/b/" and "/a/b" give "b"; "/" gives "".</summary>
        public static string GetFileName(string path)
        {
            if (path == null) return null;
            string trimmed = path.TrimEnd('/', '\\');
            int slash = trimmed.LastIndexOfAny(new char[] { '/', '\\' });
            return slash < 0 ? trimmed : trimmed.Substring(slash + 1);
        }
    }
}
