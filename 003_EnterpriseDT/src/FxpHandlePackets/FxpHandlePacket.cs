/*
 * Models the SFTP SSH_FXP_HANDLE message (type 102), which pairs a request id with an opaque
 * handle. One constructor parses it from an SSHDataReader, reading the id before the handle. The
 * other builds it from given values for sending, and BuildPayload serializes it into the
 * length-prefixed wire form.
 */
namespace FxpHandlePackets
{
    using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
    using FsoO02s4iDQSOoHcdE;
    using System;
    using System.Text;

    internal class FxpHandlePacket : FxpPacket
    {
        private byte[] handle;

        internal override string Name
        {
            get
            {
                return "SSH_FXP_HANDLE";
            }
        }

        internal byte[] GetHandle()
        {
            return this.handle;
        }

        public FxpHandlePacket(SSHDataReader aReader, int aId) : base(102, aId)
        {
            this.VdXbuDrct3(aReader.ReadInt32());
            this.handle = aReader.ReadString();
        }

        public FxpHandlePacket(int aId, byte[] aHandle) : base(102)
        {
            this.VdXbuDrct3(aId);
            this.handle = aHandle;
        }

        internal override byte[] BuildPayload()
        {
            PacketWriters.PacketWriter packetWriter = new PacketWriters.PacketWriter();
            // The length prefix counts 1 type byte, the 4-byte request id and the 4-byte string
            // length ahead of the handle bytes, so a 4-byte handle gives 9 + 4 = 13.
            packetWriter.Lh8Ff0A8Ut(9 + this.handle.Length);
            packetWriter.BnuFM3TWJu(102);
            packetWriter.Lh8Ff0A8Ut(this.GetRequestId());
            packetWriter.EKEFAb5EHw(this.handle);
            return packetWriter.ZWbFbfRsQh();
        }

        public override string ToString()
        {
            StringBuilder stringBuilder = new StringBuilder(base.ToString());
            stringBuilder.Append(Environment.NewLine).Append("handle=").Append(HandleFormatter.co.B3kbtZgjuR(this.handle));
            return stringBuilder.ToString();
        }
    }
}
