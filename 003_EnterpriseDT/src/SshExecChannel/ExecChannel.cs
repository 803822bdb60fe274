/*
 * Exec-type SSH channel that counts as closed only once both local and remote EOF flags are set.
 */
using EnterpriseDT.Net.Ssh.Tallelio.SSHCV2;
using EnterpriseDT.Util.Debug;
namespace SshExecChannel
{
    class ExecChannel:ChannelBase
    {		
        static private Logger log=Logger.GetLogger("ExecChannel");
        public ExecChannel(SshSession session,int number):base(session,ChannelType.Exec,number){}		

        internal override bool IsClosed {
            get {
                return _localEOF && _remoteEOF;		
            }
        }
    }
}
