/*
 * SSH exception that carries a detail string alongside its message, returned unchanged by
 * GetDetail.
 */
using System;


namespace SshErrors
{
    internal class SshDetailedException:
        EnterpriseDT.Net.Ssh.Tallelio.SSHC.SSHException
    {
        private String detail;
        
        public SshDetailedException(String message, String detail) : base(message)
        {
            this.detail=detail; 
        }

        public String GetDetail() { return detail; }
    }
}
