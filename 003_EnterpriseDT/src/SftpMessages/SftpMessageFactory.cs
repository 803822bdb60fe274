/*
 * Turns a received SFTP packet into a typed reply object. The value that incQAneAm returns from a
 * fresh reader over the buffer, cast to byte, selects the reply class. That class is built from
 * the same reader and the whole buffer length. Any other type code is logged as an error and
 * yields null.
 */
using SftpRequests;

using SftpPacketReading;
using EnterpriseDT.Net.Ftp;
using yhia0fga66QedTmX26h;
using KupEuyJRSyhV9eFonoK;
using dQK7uEJJJLvy4EnGZc9;
using GuAwkJJqI7RTWcaCCm4;
using A9LXCgnNmDxpooRJlvT;
using uabUUdnYiUJfNb2c4sO;
using PXacfpn3olcr7vavstp;
using SftpProtocol;
using EnterpriseDT.Util.Debug;

namespace SftpMessages
{
	internal class SftpMessageFactory
	{
        private static Logger log = Logger.GetLogger("SFTPMessageFactory");

		internal static SftpRequest Create(byte[] b)
		{
			SftpRequest p = null;			
			IPacketReader r = new PacketReader(b);
			// s is the full buffer length, including the type byte that has already been read.
			int s = b.Length;

			byte t = (byte) r.incQAneAm();
            log.Debug("Received message (type=" + t + ",len=" + s + ")");
			switch(t)
			{
				case SftpConstants.MsgVersion	: p = new SftpVersionMessage(r,s);break;
				case SftpConstants.MsgName	: p = new SftpNameMessage(r,s);break;
				case SftpConstants.MsgStatus	: p = new SftpStatusMessage(r,s);break;
				case SftpConstants.MsgAttrs	: p = new SftpAttrsMessage(r,s);break;
				case SftpConstants.MsgData	: p = new SftpDataMessage(r,s);break;
				case SftpConstants.MsgHandle: p = new SftpHandleMessage(r,s);break;
				// Request codes such as MsgOpen also land here, so callers must handle a null
				// result.
				default				: 
					log.Error("Unknown message type=" + t);
					break;
			}
			return p;
		}
	}
}
