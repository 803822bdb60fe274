/*
 * Maps compression algorithms to and from their wire names, and builds a compressor for one
 * direction of a connection. ToName and ParseAlgorithm reverse each other over the two known
 * values. CreateCompressor returns a zlib compressor that deflates outgoing data or inflates
 * incoming data.
 */
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Net.Ftp.Ssh;
using EnterpriseDT.Util.Debug;
using RvnNRQWmuoE73N3rZKt;
using tSrncUWxx7FQXI3PGVD;
namespace CompressionFactories
{	
	internal class CompressionFactory
	{
		static Logger log = Logger.GetLogger ("CompressionFactory");

		internal static Compressor CreateCompressor(CompressionAlgorithm algorithm, bool sendDirection) 
		{
			switch (algorithm) 
			{
				// No compressor is built for None, so callers get null and must skip compression
				// rather than call into it.
				case CompressionAlgorithm.None:
					return null;
				case CompressionAlgorithm.Zlib:{
					log.Debug("Using zlib compression");
					ZlibCompressor c = new ZlibCompressor();
					if(sendDirection)
						c.Init(CompressionType.DEFLATER, 6);
					else
						c.Init(CompressionType.INFLATER, 0);
					return c;
				}
				default:
					throw new SSHException("Unknown algorithm "+algorithm);
			}
		}

		internal static string ToName(CompressionAlgorithm algorithm) 
		{
			switch (algorithm) 
			{
				case CompressionAlgorithm.None:
					return  "none";
				case CompressionAlgorithm.Zlib:
					return  "zlib";
				default:
					throw new SSHException("Unknown algorithm "+algorithm);
			}
		}

		internal static CompressionAlgorithm ParseAlgorithm(string name) 
		{
			// Names must match exactly, including case. "ZLIB" or a null name ends at the
			// exception below.
			if(name=="none")
				return CompressionAlgorithm.None; 
			if(name=="zlib")
				return CompressionAlgorithm.Zlib;
			throw new SSHException("Unknown algorithm "+name);
		}
	}
}
