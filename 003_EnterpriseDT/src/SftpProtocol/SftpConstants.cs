/*
 * Byte codes for SFTP packet types: client requests numbered 1 to 20, server replies 101 to 105,
 * and extended request and reply 200 and 201.
 */
namespace SftpProtocol
{
	internal class SftpConstants
	{
		// SFTP spec message codes
		internal const byte MsgInit = 1;
		internal const byte MsgVersion = 2;
		internal const byte MsgOpen = 3;
		internal const byte MsgClose = 4;
		internal const byte MsgRead = 5;
		internal const byte MsgWrite = 6;
		internal const byte MsgLstat = 7;
		internal const byte MsgFstat = 8;
		internal const byte MsgSetStat = 9;
		internal const byte MsgFsetStat = 10;
		internal const byte MsgOpenDir = 11;
		internal const byte MsgReadDir = 12;
		internal const byte MsgRemove = 13;
		internal const byte MsgMkdir = 14;
		internal const byte MsgRmdir = 15;
		internal const byte MsgRealPath = 16;
		internal const byte MsgStat = 17;
		internal const byte MsgRename = 18;
		internal const byte MsgReadLink = 19;
		internal const byte MsgSymLink = 20;

		// server message types
		internal const byte MsgStatus = 101;
		internal const byte MsgHandle = 102;
		internal const byte MsgData = 103;
		internal const byte MsgName = 104;
		internal const byte MsgAttrs = 105;

		// extension message types
		internal const byte MsgExtended = 200;
		internal const byte MsgExtendedReply = 201;
	}
}
