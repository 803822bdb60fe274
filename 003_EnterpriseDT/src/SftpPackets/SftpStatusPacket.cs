/*
 * Parses an SFTP SSH_FXP_STATUS reply from a reader. It first reads an integer that is passed to
 * the base through ags, then the status code. After that come an optional UTF-8 message, an
 * optional ASCII language tag and any further ASCII strings. Each optional part is read only while
 * reader.ajt() is at least 4. Shorter replies therefore leave the later fields unset.
 */
namespace SftpPackets
{
	internal class SftpStatusPacket : SftpPacketCore.SftpPacket
	{
		/// <summary>
		/// Status codes 0 to 30 as carried in the packet; IsOk treats only 0 as success.
		/// </summary>
		public const int Ok = 0;
		public const int Eof = 1;
		public const int NoSuchFile = 2;
		public const int PermissionDenied = 3;
		public const int Failure = 4;
		public const int BadMessage = 5;
		public const int NoConnection = 6;
		public const int ConnectionLost = 7;
		public const int OpUnsupported = 8;
		public const int InvalidHandle = 9;
		public const int NoSuchPath = 10;
		public const int FileAlreadyExists = 11;
		public const int WriteProtect = 12;
		public const int NoMedia = 13;
		public const int NoSpaceOnFilesystem = 14;
		public const int QuotaExceeded = 15;
		public const int UnknownPrincipal = 16;
		public const int LockConflict = 17;
		public const int DirNotEmpty = 18;
		public const int NotADirectory = 19;
		public const int InvalidFilename = 20;
		public const int LinkLoop = 21;
		public const int CannotDelete = 22;
		public const int InvalidParameter = 23;
		public const int FileIsADirectory = 24;
		public const int ByteRangeLockConflict = 25;
		public const int ByteRangeLockRefused = 26;
		public const int DeletePending = 27;
		public const int FileCorrupt = 28;
		public const int OwnerInvalid = 29;
		public const int GroupInvalid = 30;
		private int errorCode;
		private string errorMessage;
		private string language;
		private System.Collections.Specialized.StringCollection extraStrings = new System.Collections.Specialized.StringCollection();

		internal SftpStatusPacket(SftpReading.SftpReader reader, int length):base((byte) SftpProtocolConstants.SftpPacketType.SSH_FXP_STATUS, length)
		{
			// The integer handed to ags is read before the status code, so these two reads must
			// stay in this order.
			ags(reader.aju()) ;
			errorCode = reader.aju();

			SftpPacketCore.SftpPacket.log.Debug("ErrorCode|Status=" + errorCode) ;

			// A reply may end right after the code. In that case errorMessage and language stay
			// null and extraStrings stays empty.
			if (reader.ajt() < 4)
				return;
			errorMessage = (System.Text.Encoding.UTF8).GetString(reader.PqKIrwpcg());
			if (reader.ajt() < 4)
				return;
			language = (System.Text.Encoding.ASCII).GetString(reader.PqKIrwpcg());
			// Every remaining string is collected while ajt() stays at 4 or more; null results are
			// skipped.
			while (reader.ajt() >= 4)
			{
				string text = (System.Text.Encoding.ASCII).GetString(reader.PqKIrwpcg());
				if (text != null)
					extraStrings.Add(text);
			}
		}

		internal override string Name
		{
			get
			{
				return "SSH_FXP_STATUS";
			}
		}
		internal bool IsOk()
		{
			return errorCode == 0 ;
		}
		internal int GetErrorCode(){
			return errorCode ;
		}
		internal string GetErrorMessage(){
			return errorMessage ;
		}
		internal string GetLanguage(){
			return language ;
		}
		internal System.Collections.Specialized.StringCollection GetExtraStrings(){
			return extraStrings ;
		}
		/// <summary>
		/// Adds the code, message and language but not the extra strings; a null message or
		/// language appends nothing after its label.
		/// </summary>
		public override string ToString()
		{
			string text = base.ToString();
			System.Text.StringBuilder stringBuilder = new System.Text.StringBuilder(text);
			stringBuilder.Append(System.Environment.NewLine).Append("errorCode=").Append(errorCode);
			stringBuilder.Append(System.Environment.NewLine).Append("errorMessage=").Append(errorMessage);
			stringBuilder.Append(System.Environment.NewLine).Append("language=").Append(language);
			return stringBuilder.ToString();
		}

	}
}
