/*
 * Contract that parses an SFTP message from a whole byte array or a sub-range, and separately
 * processes a parsed message.
 */
using EnterpriseDT.Net.Ftp.Ssh;

namespace App.Sftp.Messages
{
    internal interface ISftpMessageHandler
    {
        SFTPMessage ReadMessage(byte[] value);

        SFTPMessage ReadMessage(byte[] value, int index, int count);

        void ProcessMessage(SFTPMessage msg);
    }
}
