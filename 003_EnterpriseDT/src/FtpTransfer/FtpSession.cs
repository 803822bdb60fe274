/*
 * Groups session state in public fields; both lists, the file factory and the callback all start
 * null until assigned.
 */
using System.Collections;
using System.Diagnostics.CodeAnalysis;
using System.Windows.Forms;
using System.Net.Sockets;

namespace FtpTransfer
{
  class FtpSession
  {
    public ArrayList Entries;

    public EnterpriseDT.Net.Ftp.FTPFileFactory FileFactory = null;

        public EnterpriseDT.Net.Ftp.FTPFileCallback FileCallback = null;

    public ArrayList Listings;
  }
}
