using System;
using EnterpriseDT.Net.Ftp.Ssh;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using tF1qdHAmLnH8v3XgeVy;
using XArgswtet2noi2X1NJV;

namespace SftpNameMessages
{

	class NameResponse : SFTPMessage
	{
		public NameResponse(int reqid, BIuXRlAslps9dAH54Zt.FileEntry[] files, System.Text.Encoding m) : base(SSH_FXP_NAME)
		{
			InitializationGuard.IU9LmnfiOo1DT();
			svHILH0k49i(reqid);			
			entries = files;	
			encoding = m;		
		}		

		public NameResponse(int reqid, string file, System.Text.Encoding m) : base(SSH_FXP_NAME)
		{
			InitializationGuard.IU9LmnfiOo1DT();
			svHILH0k49i(reqid);					
			entries = new BIuXRlAslps9dAH54Zt.FileEntry[1];
			entries[0] = new BIuXRlAslps9dAH54Zt.FileEntry(file, new FileAttributes(), null);		
			encoding = m;
		}

		internal override byte[] Serialize()
		{
			byte[] array = SerializeEntries();
			oMRT8GLEMYlaE6wDUgu.PacketWriter writer = new oMRT8GLEMYlaE6wDUgu.PacketWriter();
			// The 5 covers the type byte and a four-byte field. The entry block has no prefix
			// because it starts with its own count. One entry "a", "b" with 12 attribute bytes
			// makes a block of 4 + 5 + 5 + 12 = 26.
			writer.X4jIHn66PSn(5 + array.Length);
			writer.Al2IHg14gQq(104);
			writer.X4jIHn66PSn(AOBILUr3Fb8());
			writer.y6IIH2b6EEP(array);
			return writer.r7MIHZkTaAt();
		}

		private byte[] SerializeEntries()
		{
			oMRT8GLEMYlaE6wDUgu.PacketWriter writer = new oMRT8GLEMYlaE6wDUgu.PacketWriter();
			writer.X4jIHn66PSn(entries.Length);
			foreach (BIuXRlAslps9dAH54Zt.FileEntry entry in entries)
			{
				byte[] bytes = encoding.GetBytes(entry.afQISM7U6VU());
				byte[] bytes2 = encoding.GetBytes(entry.ptFISWjpHAd());
				writer.WriteAsString(bytes);
				writer.WriteAsString(bytes2);
				writer.y6IIH2b6EEP(entry.YqpIS5vMj08().YVBISsweIyJ());
			}			
			return writer.r7MIHZkTaAt();
		}

		internal NameResponse(SSHDataReader r, int l, System.Text.Encoding m) : base(SSH_FXP_NAME, l)
		{			
			InitializationGuard.IU9LmnfiOo1DT();			
			encoding = m;
			svHILH0k49i(r.ReadInt32());
			int num = r.ReadInt32();
			// A negative count is rejected outright rather than clamped.
			if (num < 0)
			{
				throw new System.IO.InvalidDataException("Invalid SSH_FXP_NAME entry count: " + num);
			}
			// Each entry holds two length-prefixed strings, so a count above the bytes left cannot
			// be real. Clamping stops a bogus count from sizing a huge array: a count of 1000 with
			// 40 bytes left allocates 40 slots.
			if (num > r.Available)
			{
				num = (int)r.Available;
			}

			entries = new BIuXRlAslps9dAH54Zt.FileEntry[num];
			log.Debug("SSH_FXP_NAME: requestID={0}, {1} files", AOBILUr3Fb8(), num);				
			for (int i = 0; i < num; i++)
			{
				// Reading stops once the input runs out, and any slots not reached stay null.
				if (r.Available <= 0) break;

				string text = m.GetString(r.ReadString());
				log.Log(EnterpriseDT.Util.Debug.Level.ALL, "count={0},short={1}", i, text);

				string text2 = m.GetString(r.ReadString());
				log.Log(EnterpriseDT.Util.Debug.Level.ALL, "count={0},long={1}", i, text2);
				
				// fileContext is never set while the constructor runs, so entries parsed here are
				// given null.
				entries[i] = new BIuXRlAslps9dAH54Zt.FileEntry(text, text2, new FileAttributes(r), fileContext);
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
		
		public BIuXRlAslps9dAH54Zt.FileEntry[] GetEntries()
		{
			return entries;
		}
		
		internal D9nXWlABlTSxvUjk8DT.FileContext GetFileContext()
		{
			return fileContext;
		}

		internal void SetFileContext(D9nXWlABlTSxvUjk8DT.FileContext v)
		{
			fileContext = v;
		}

		D9nXWlABlTSxvUjk8DT.FileContext fileContext;
		BIuXRlAslps9dAH54Zt.FileEntry[] entries;
		System.Text.Encoding encoding;		
	}
}
