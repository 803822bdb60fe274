/*
 * Runs the shared part of an SSH key exchange: it builds and sends a KEXINIT message from the
 * algorithm lists in the session config, parses the peer's KEXINIT reply, and activates the new
 * keys once NEWKEYS arrives. Subclasses supply packet sending, algorithm selection from the peer's
 * name-lists, parsing of the rest of the reply, and key activation. CurrentState moves from
 * Initial through the wait states to Established. Both raw KEXINIT payloads, the Diffie-Hellman
 * values and the derived ciphers, MACs and compression contexts are kept in fields for subclasses
 * to fill and use.
 */
using System;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using EnterpriseDT.Net.Ssh.Tallelio.SSHCV2;
using EnterpriseDT.Util;
using EnterpriseDT.Util.Debug;
using PacketWriters;
using L2u65Cyf4GE6CKMp0Ln;
using lOG7j2um3x5jsMlVGBw;
using lo687Vu4LPafabcpcZd;
using ovIqeku1IKVZ2n545G4;
using P7fNfvkzTItUNwwtAP0;
using Ssh2Packets;
using SLPgNcufKi17HSWCdi9;
using yG8di4hNsZVm8GDtaBr;
using yRuAo0uKCXLSREhQvXW;
using ZppntOwtqGbkKred5sW;

namespace SshKeyExchange
{
	internal abstract class AbstractKeyExchanger
	{
		/// <summary>
		/// Plain exchanges use the WaitKex states and group exchanges use the WaitGroupExchange
		/// states; SendKexInit chooses which branch to enter.
		/// </summary>
		public enum KeyExchangeState
		{
			Initial,
			WaitKexInitReply,
			WaitKexDhReply,
			WaitNewKeys,
			WaitGroupExchangeKexInitReply,
			WaitGroupExchangeGroup,
			WaitGroupExchangeReply,
			WaitGroupExchangeNewKeys,
			NewKeysSent,
			Established
		}

		protected const int DefaultBufferSize = 1024;

		private static Logger Log = Logger.GetLogger("AbstractKeyExchanger");

		protected SshSessionConfig Config;

		protected KeyExchangeContext ExchangeContext;

		/// <summary>
		/// The raw KEXINIT payloads are kept unchanged so that the exchange hash can later be
		/// computed over them.
		/// </summary>
		protected byte[] ServerKexInitPayload;

		protected byte[] ClientKexInitPayload;

		protected bool IsWaitingReply;

		protected KeyExchangeState CurrentState;

		/// <summary>
		/// Starts true and is cleared only by RequireAlgorithm when an agreed algorithm is not
		/// first in the server's list.
		/// </summary>
		protected bool KexGuessMatches;

		protected bool IsRekeying;

		protected bool ExchangeFlag;

		protected BigInteger DhPrivate;

		protected BigInteger DhPublic;

		protected BigInteger DhPeerPublic;

		protected BigInteger DhSharedSecret;

		protected BigInteger DhGenerator;

		protected byte[] ExchangeHash;

		protected byte[] SessionIdentifier;

		protected PacketCipher ClientCipher;

		protected PacketCipher ServerCipher;

		protected MacAlgorithm ClientMac;

		protected MacAlgorithm ServerMac;

		protected CompressionContext ClientCompression;

		protected CompressionContext ServerCompression;

		/// <summary>
		/// HandleNewKeysReply blocks on this event until the new keys are ready, then closes it, so
		/// the event serves one exchange only.
		/// </summary>
		protected ManualResetEvent KeysReady;

		/// <summary>
		/// Static, so every instance shares the parsed primes once the DH_PRIME properties have
		/// built them.
		/// </summary>
		protected static BigInteger Group1PrimeCache = null;

		protected static BigInteger Group14PrimeCache = null;

		internal abstract void SendPacket(byte[] packet);

		internal abstract void ActivateInboundKeys();

		internal abstract void FinishKeyExchange();

		internal abstract void ActivateOutboundKeys();

		protected abstract KeyExchangeMethod ParseKeyExchangeMethod(string names);

		protected abstract PublicKeyAlgorithm ParsePublicKeyAlgorithm(string names);

		protected abstract CipherAlgorithm ParseCipherAlgorithm(string names);

		protected abstract CompressionAlgorithm ParseCompressionAlgorithm(string names);

		protected abstract MACAlgorithm ParseMacAlgorithm(string names);

		protected abstract void ReadKeyExchangeReply(Encoding encoding, SSH2DataReader reader);

		/// <summary>
		/// The state starts at Initial; StartKeyExchange or SendKexInit must be called to leave it.
		/// </summary>
		internal AbstractKeyExchanger(SshSessionConfig config, KeyExchangeContext context, byte[] sessionId)
		{
			KexGuessMatches = true;
			Config = config;
			ExchangeContext = context;
			SessionIdentifier = sessionId;
			CurrentState = KeyExchangeState.Initial;
		}

		internal KeyExchangeState GetState()
		{
			return CurrentState;
		}

		/// <summary>
		/// The state set here is replaced inside SendKexInit, which picks the plain or
		/// group-exchange wait state.
		/// </summary>
		internal void StartKeyExchange()
		{
			IsWaitingReply = false;
			CurrentState = KeyExchangeState.WaitKexInitReply;
			SendKexInit();
		}

		internal void ResetState()
		{
			CurrentState = KeyExchangeState.Initial;
		}

		internal void SendKexInit()
		{
			Log.Debug("Sending SSH_MSG_KEXINIT");
			PacketWriter writer = new PacketWriter();
			writer.tRTF8OYX59(PacketType.SSH_MSG_KEXINIT);
			// The 16-byte cookie is filled by NextBytes from the generator that Config.teqH0DMvjeV
			// returns, so each KEXINIT differs.
			byte[] cookie = new byte[16];
			Config.teqH0DMvjeV().NextBytes(cookie);
			writer.no(cookie);
			writer.gk8F1tmDg3(BuildKexAlgorithmList());
			writer.gk8F1tmDg3(BuildHostKeyAlgorithmList());
			// Cipher, MAC and compression lists are each written twice, once for each direction,
			// and both copies use the same configured list.
			writer.gk8F1tmDg3(BuildCipherList());
			writer.gk8F1tmDg3(BuildCipherList());
			writer.gk8F1tmDg3(BuildMacList());
			writer.gk8F1tmDg3(BuildMacList());
			writer.gk8F1tmDg3(BuildCompressionList());
			writer.gk8F1tmDg3(BuildCompressionList());
			// The two empty strings fill the language name-list slots, the false value says that
			// no guessed kex packet follows, and the trailing 0 fills the reserved field.
			writer.gk8F1tmDg3("");
			writer.gk8F1tmDg3("");
			writer.QnBF0bgBDP(bit: false);
			writer.Lh8Ff0A8Ut(0);
			// The payload is saved before it is sent because it is an input to the exchange hash.
			ClientKexInitPayload = writer.ZWbFbfRsQh();
			// The branch depends on the method already stored in ExchangeContext, which is a
			// previous negotiation or a preset value and not the outcome of this KEXINIT.
			if (ExchangeContext.txSGbp2xxw != KeyExchangeMethod.DiffieHellmanGroupExchangeSha1 && ExchangeContext.txSGbp2xxw != KeyExchangeMethod.DiffieHellmanGroupExchangeSha256)
			{
				CurrentState = KeyExchangeState.WaitKexInitReply;
			}
			else
			{
				CurrentState = KeyExchangeState.WaitGroupExchangeKexInitReply;
			}
			SendPacket(ClientKexInitPayload);
			Log.Debug("Sent SSH_MSG_KEXINIT");
		}

		/// <summary>
		/// Only the kex and host-key lists are read here; ReadKeyExchangeReply consumes the rest of
		/// the reader, so the reader must stay positioned right after the host-key list.
		/// </summary>
		internal void HandleKexInitReply(Ssh2Packet packet)
		{
			Log.Debug("Processing SSH_MSG_KEXINIT reply");
			ServerKexInitPayload = packet.GetPayload();
			SSH2DataReader reader = new SSH2DataReader(ServerKexInitPayload);
			// The 17 bytes are the message-type byte followed by the 16-byte cookie; type 20 is
			// SSH_MSG_KEXINIT.
			byte[] header = reader.Read(17);
			if (header[0] != 20)
			{
				throw new SSHException($"Response is not SSH_MSG_KEXINIT but {array[0]}");
			}
			Encoding ascii = Encoding.ASCII;
			string remoteKexAlgorithms = ascii.GetString(reader.ReadString());
			Log.Debug("Remote kex alg=" + remoteKexAlgorithms);
			// The raw list and the parsed choice are both stored, so later code can check the
			// peer's full offer.
			ExchangeContext.jXYGPNqrjw = remoteKexAlgorithms;
			ExchangeContext.txSGbp2xxw = ParseKeyExchangeMethod(remoteKexAlgorithms);
			Log.Debug("Decided kex alg= " + ExchangeContext.txSGbp2xxw);
			string remoteHostKeyAlgorithms = ascii.GetString(reader.ReadString());
			Log.Debug("Remote hostkey alg=" + remoteHostKeyAlgorithms);
			ExchangeContext.K9OG2WZQ1w = remoteHostKeyAlgorithms;
			ExchangeContext.pxOGxdKOhW = ParsePublicKeyAlgorithm(remoteHostKeyAlgorithms);
			Log.Debug("Decided hostkey alg= " + ExchangeContext.pxOGxdKOhW);
			ReadKeyExchangeReply(ascii, reader);
			Log.Debug("Processed SSH_MSG_KEXINIT reply");
		}

		protected void HandleNewKeysReply(Ssh2Packet packet)
		{
			Log.Debug("Processing SSH_MSG_NEWKEYS reply");
			try
			{
				byte[] payload = packet.GetPayload();
				// A valid NEWKEYS payload is exactly one byte with the value 21; anything else
				// throws.
				if (payload.Length != 1 || payload[0] != 21)
				{
					throw new SSHException("SSH_MSG_NEWKEYS failed");
				}
				KeysReady.WaitOne();
				KeysReady.Close();
				// Inbound keys are activated before outbound keys. The state reaches Established
				// only if both calls succeed.
				ActivateInboundKeys();
				ActivateOutboundKeys();
				CurrentState = KeyExchangeState.Established;
			}
			finally
			{
				// FinishKeyExchange runs even when the payload check or key activation throws.
				FinishKeyExchange();
			}
			Log.Debug("Processed SSH_MSG_NEWKEYS reply");
			Log.Info("Negotiated new keys successfully");
		}

		/// <summary>
		/// Computes HASH(K || H || letter || session id). If that digest is too short, it extends
		/// the key with HASH(K || H || first digest). SHA-256 is used only for group-exchange
		/// SHA-256, and SHA-1 is used otherwise. With SHA-1 and length 32, 20 bytes come from the
		/// first hash and 12 from the second.
		/// </summary>
		protected byte[] DeriveKey(BigInteger sharedSecret, byte[] exchangeHash, char letter, int length)
		{
			byte[] key = new byte[length];
			PacketWriter writer = new PacketWriter();
			writer.Write(sharedSecret);
			writer.no(exchangeHash);
			writer.BnuFM3TWJu((byte)letter);
			writer.no(SessionIdentifier);
			byte[] firstHash = null;
			firstHash = ((ExchangeContext.txSGbp2xxw == KeyExchangeMethod.DiffieHellmanGroupExchangeSha256) ? new SHA256Managed().ComputeHash(writer.ZWbFbfRsQh()) : new SHA1CryptoServiceProvider().ComputeHash(writer.ZWbFbfRsQh()));
			if (firstHash.Length >= length)
			{
				Array.Copy(firstHash, 0, key, 0, length);
				return key;
			}
			// The second round omits the letter and the session id and feeds in the first digest.
			writer = new PacketWriter();
			writer.Write(sharedSecret);
			writer.no(exchangeHash);
			writer.no(firstHash);
			byte[] secondHash = ((ExchangeContext.txSGbp2xxw == KeyExchangeMethod.DiffieHellmanGroupExchangeSha256) ? new SHA256Managed().ComputeHash(writer.ZWbFbfRsQh()) : new SHA1CryptoServiceProvider().ComputeHash(writer.ZWbFbfRsQh()));
			if (firstHash.Length + secondHash.Length >= length)
			{
				Array.Copy(firstHash, 0, key, 0, firstHash.Length);
				Array.Copy(secondHash, 0, key, firstHash.Length, length - firstHash.Length);
				return key;
			}
			// Reached when the length is more than two digests, for example a request above 40
			// bytes with SHA-1 or above 64 with SHA-256.
			throw new SSHException("necessary key length is too big");
		}

		/// <summary>
		/// The server list is split on commas and matched exactly, so names are case-sensitive and
		/// spaces are not trimmed. With the list "a,b,c", asking for "b" finds index 1 and clears
		/// KexGuessMatches, while "d" throws.
		/// </summary>
		protected void RequireAlgorithm(string algorithmType, string serverList, string algorithm)
		{
			string[] serverAlgorithms = serverList.Split(',');
			for (int i = 0; i < serverAlgorithms.Length; i++)
			{
				if (serverAlgorithms[i] == algorithm)
				{
					if (i > 0)
					{
						KexGuessMatches = false;
					}
					return;
				}
			}
			throw new SSHException("Server does not support " + algorithm + " for " + algorithmType);
		}

		/// <summary>
		/// Joins the configured kex method names with commas in config order, which is the
		/// preference order sent to the peer. An empty config throws before anything is sent. The
		/// other Build methods follow the same pattern for their own algorithm types.
		/// </summary>
		protected string BuildKexAlgorithmList()
		{
			StringBuilder stringBuilder = new StringBuilder();
			if (Config.GetKeyExchangeMethods().Length == 0)
			{
				throw new SSHException("Key exchange method is not set");
			}
			stringBuilder.Append(AlgorithmNames.DumFHLJlKA(Config.GetKeyExchangeMethods()[0]));
			for (int i = 1; i < Config.GetKeyExchangeMethods().Length; i++)
			{
				stringBuilder.Append(',');
				stringBuilder.Append(AlgorithmNames.DumFHLJlKA(Config.GetKeyExchangeMethods()[i]));
			}
			if (Log.DebugEnabled)
			{
				Log.Debug("key exchange method=" + stringBuilder);
			}
			return stringBuilder.ToString();
		}

		protected string BuildHostKeyAlgorithmList()
		{
			StringBuilder stringBuilder = new StringBuilder();
			if (Config.t5pHM90pm5A().Length == 0)
			{
				throw new SSHException("HostKeyAlgorithm is not set");
			}
			stringBuilder.Append(AlgorithmNames.V7IFxhrwOX(Config.t5pHM90pm5A()[0]));
			for (int i = 1; i < Config.t5pHM90pm5A().Length; i++)
			{
				stringBuilder.Append(',');
				stringBuilder.Append(AlgorithmNames.V7IFxhrwOX(Config.t5pHM90pm5A()[i]));
			}
			if (Log.DebugEnabled)
			{
				Log.Debug("hostkey algorithms=" + stringBuilder);
			}
			return stringBuilder.ToString();
		}

		protected string BuildCipherList()
		{
			StringBuilder stringBuilder = new StringBuilder();
			if (Config.w62HMBIs1tc().Length == 0)
			{
				throw new SSHException("CipherAlgorithm is not set");
			}
			stringBuilder.Append(CipherNameMapper.QLI69Y6faR(Config.w62HMBIs1tc()[0]));
			for (int i = 1; i < Config.w62HMBIs1tc().Length; i++)
			{
				stringBuilder.Append(',');
				stringBuilder.Append(CipherNameMapper.QLI69Y6faR(Config.w62HMBIs1tc()[i]));
			}
			if (Log.DebugEnabled)
			{
				Log.Debug("ciphers=" + stringBuilder);
			}
			return stringBuilder.ToString();
		}

		protected string BuildCompressionList()
		{
			StringBuilder stringBuilder = new StringBuilder();
			if (Config.GetCompressionAlgorithms().Length == 0)
			{
				throw new SSHException("CompressionAlgorithm is not set");
			}
			stringBuilder.Append(CompressionNameMapper.LFA6sgUJA1(Config.GetCompressionAlgorithms()[0]));
			for (int i = 1; i < Config.GetCompressionAlgorithms().Length; i++)
			{
				stringBuilder.Append(',');
				stringBuilder.Append(CompressionNameMapper.LFA6sgUJA1(Config.GetCompressionAlgorithms()[i]));
			}
			if (Log.DebugEnabled)
			{
				Log.Debug("compression algorithms=" + stringBuilder);
			}
			return stringBuilder.ToString();
		}

		protected string BuildMacList()
		{
			StringBuilder stringBuilder = new StringBuilder();
			if (Config.OMJHMSebXC5().Length == 0)
			{
				throw new SSHException("MACAlgorithm is not set");
			}
			stringBuilder.Append(MacNameMapper.GetAlgorithmName(Config.OMJHMSebXC5()[0]));
			for (int i = 1; i < Config.OMJHMSebXC5().Length; i++)
			{
				stringBuilder.Append(',');
				stringBuilder.Append(MacNameMapper.GetAlgorithmName(Config.OMJHMSebXC5()[i]));
			}
			if (Log.DebugEnabled)
			{
				Log.Debug("MACs=" + stringBuilder);
			}
			return stringBuilder.ToString();
		}

		/// <summary>
		/// Only group1 and group14 have fixed primes here; any other method, including group
		/// exchange, throws.
		/// </summary>
		protected BigInteger GetDhPrime()
		{
			switch (ExchangeContext.H4wyLJVCoM())
			{
			case KeyExchangeMethod.DiffieHellmanGroup1Sha1:
				Log.Debug("DH_PRIME_GROUP1");
				return DH_PRIME_GROUP1;
			case KeyExchangeMethod.DiffieHellmanGroup14Sha1:
				Log.Debug("DH_PRIME_GROUP14");
				return DH_PRIME_GROUP14;
			default:
				throw new SSHException("Unknown key exchange method " + ExchangeContext.H4wyLJVCoM());
			}
		}

		/// <summary>
		/// The hex text is parsed in radix 16 on first access and cached in Group1PrimeCache for
		/// all later calls.
		/// </summary>
		protected static BigInteger DH_PRIME_GROUP1
		{
			get
			{
				if (Group1PrimeCache == null)
				{
					StringBuilder stringBuilder = new StringBuilder();
					stringBuilder.Append("FFFFFFFFFFFFFFFFC90FDAA22168C234C4C6628B80DC1CD1");
					stringBuilder.Append("29024E088A67CC74020BBEA63B139B22514A08798E3404DD");
					stringBuilder.Append("EF9519B3CD3A431B302B0A6DF25F14374FE1356D6D51C245");
					stringBuilder.Append("E485B576625E7EC6F44C42E9A637ED6B0BFF5CB6F406B7ED");
					stringBuilder.Append("EE386BFB5A899FA5AE9F24117C4B1FE649286651ECE65381");
					stringBuilder.Append("FFFFFFFFFFFFFFFF");
					Group1PrimeCache = new BigInteger(stringBuilder.ToString(), 16);
				}
				return Group1PrimeCache;
			}
		}

		/// <summary>
		/// Built lazily from hex in the same way as DH_PRIME_GROUP1 and cached in
		/// Group14PrimeCache.
		/// </summary>
		protected static BigInteger DH_PRIME_GROUP14
		{
			get
			{
				if (Group14PrimeCache == null)
				{
					StringBuilder stringBuilder = new StringBuilder();
					stringBuilder.Append("FFFFFFFFFFFFFFFFC90FDAA22168C234C4C6628B80DC1CD1");
					stringBuilder.Append("29024E088A67CC74020BBEA63B139B22514A08798E3404DD");
					stringBuilder.Append("EF9519B3CD3A431B302B0A6DF25F14374FE1356D6D51C245");
					stringBuilder.Append("E485B576625E7EC6F44C42E9A637ED6B0BFF5CB6F406B7ED");
					stringBuilder.Append("EE386BFB5A899FA5AE9F24117C4B1FE649286651ECE45B3D");
					stringBuilder.Append("C2007CB8A163BF0598DA48361C55D39A69163FA8FD24CF5F");
					stringBuilder.Append("83655D23DCA3AD961C62F356208552BB9ED529077096966D");
					stringBuilder.Append("670C354E4ABC9804F1746C08CA18217C32905E462E36CE3B");
					stringBuilder.Append("E39E772C180E86039B2783A2EC07A28FB5C55DF06F4C52C9");
					stringBuilder.Append("DE2BCBF6955817183995497CEA956AE515D2261898FA0510");
					stringBuilder.Append("15728E5A8AACAA68FFFFFFFFFFFFFFFF");
					Group14PrimeCache = new BigInteger(stringBuilder.ToString(), 16);
				}
				return Group14PrimeCache;
			}
		}
	}
}
