/*
 * Builds and parses SFTP SSH_FXP_NAME replies, which carry a request id and a list of file
 * entries. Outgoing replies come from an entry array or a single name and are written by
 * Serialize, which frames the entry block that SerializeEntries produces. Incoming replies are
 * read from an SSHDataReader by the internal constructor. The stored Encoding converts names
 * between strings and bytes in both directions.
 */
using System;
using EnterpriseDT.Net.Ftp.Ssh;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using SftpAttributes;
using XArgswtet2noi2X1NJV;

namespace SftpNameMessages
{

	class NameResponse : SFTPMessage
	{
		public NameResponse(int reqid, SftpFileEntries.FileEntry[] files, System.Text.Encoding m) : base(SSH_FXP_NAME)
		{
			InitializationGuard.IU9LmnfiOo1DT();
			SetRequestId(reqid);			
			entries = files;	
			encoding = m;		
		}		

		/// <summary>
		/// Wraps one name as a one-entry reply with default attributes, so a caller answering with
		/// a single path need not build an array.
		/// </summary>
		public NameResponse(int reqid, string file, System.Text.Encoding m) : base(SSH_FXP_NAME)
		{
			InitializationGuard.IU9LmnfiOo1DT();
			SetRequestId(reqid);					
			entries = new SftpFileEntries.FileEntry[1];
			entries[0] = new SftpFileEntries.FileEntry(file, new FileAttributes(), null);		
			encoding = m;
		}

		/// <summary>
		/// The layout is a uint32 length, the type byte, a uint32 request id, then the entry block.
		/// The length counts everything after itself, so 5 is the type byte plus the request id; a
		/// 40-byte entry block gives 45.
		/// </summary>
		internal override byte[] Serialize()
		{
			byte[] entryBytes = SerializeEntries();
			SftpPacketWriting.PacketWriter writer = new SftpPacketWriting.PacketWriter();
			writer.WriteInt32(5 + entryBytes.Length);
			// 104 is the SSH_FXP_NAME type code in the SFTP protocol.
			writer.Write(104);
			writer.WriteInt32(RequestId());
			writer.WriteBytes(entryBytes);
			return writer.ToByteArray();
		}

		/// <summary>
		/// Writes the entry count, then for each entry its short and long names as length-prefixed
		/// strings in the stored Encoding, followed by its attribute bytes.
		/// </summary>
		private byte[] SerializeEntries()
		{
			SftpPacketWriting.PacketWriter writer = new SftpPacketWriting.PacketWriter();
			writer.WriteInt32(entries.Length);
			foreach (SftpFileEntries.FileEntry entry in entries)
			{
				byte[] bytes = encoding.GetBytes(entry.GetFileName());
				byte[] bytes2 = encoding.GetBytes(entry.GetLongName());
				writer.WriteAsString(bytes);
				writer.WriteAsString(bytes2);
				writer.WriteBytes(entry.GetAttributes().ToByteArray());
			}			
			return writer.ToByteArray();
		}

		/// <summary>
		/// Reads the body in wire order: the request id, the entry count, then one name, long name
		/// and attributes triple for each entry. A negative count rejects the packet.
		/// </summary>
		internal NameResponse(SSHDataReader r, int l, System.Text.Encoding m) : base(SSH_FXP_NAME, l)
		{			
			InitializationGuard.IU9LmnfiOo1DT();			
			encoding = m;
			SetRequestId(r.ReadInt32());
			int count = r.ReadInt32();
			if (count < 0)
			{
				throw new System.IO.InvalidDataException("Invalid SSH_FXP_NAME entry count: " + count);
			}
			// Each entry takes at least one byte, so clamping the count to the bytes left bounds
			// the array: a claimed 1,000,000 entries with 200 bytes left allocates 200 slots.
			if (count > r.Available)
			{
				count = (int)r.Available;
			}

			entries = new SftpFileEntries.FileEntry[count];
			log.Debug("SSH_FXP_NAME: requestID={0}, {1} files", RequestId(), count);				
			for (int i = 0; i < count; i++)
			{
				// Stops once the reader is empty, so any slots after that point stay unset.
				if (r.Available <= 0) break;

				string shortName = m.GetString(r.ReadString());
				log.Log(EnterpriseDT.Util.Debug.Level.ALL, "count={0},short={1}", i, shortName);

				string longName = m.GetString(r.ReadString());
				log.Log(EnterpriseDT.Util.Debug.Level.ALL, "count={0},long={1}", i, longName);
				
				// FileAttributes(r) consumes the attribute block from the same reader, so these
				// three reads must stay in this order.
				entries[i] = new SftpFileEntries.FileEntry(shortName, longName, new FileAttributes(r), fileContext);
			}			
		}		

		internal override string Name
		{
			get 
			{
				return "SSH_FXP_NAME";
			}
		}
		
		public override string ToString() 
		{
			System.Text.StringBuilder s = new System.Text.StringBuilder(base.ToString());
			for (int i = 0; i < entries.Length; i++)
			{
				s.Append(Environment.NewLine).Append(entries[i].ToString());
			}			
			return(s.ToString());
		}
		
		public SftpFileEntries.FileEntry[] GetEntries()
		{
			return entries;
		}
		
		internal SftpFileContexts.FileContext GetFileContext()
		{
			return fileContext;
		}

		internal void SetFileContext(SftpFileContexts.FileContext v)
		{
			fileContext = v;
		}

		SftpFileContexts.FileContext fileContext;
		SftpFileEntries.FileEntry[] entries;
		System.Text.Encoding encoding;		
	}
}
