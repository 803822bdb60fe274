using System;
using System.Collections.Generic;

namespace EnterpriseDT.Mentalis.Security.Ssl
{
	/// <summary>
	/// This exception is thrown when the secure channel could not be established or when an error occurs while sensitive data 
	/// is exchanged over the secure channel.
	/// </summary>
	public class SecureSocketException : System.Net.Sockets.SocketException
	{
		/// <summary>
		/// Creates a new SecureSocketException with the given message.
		/// </summary>
		/// <param name="message">The message describing the reasons that lead to the exception.</param>
		public SecureSocketException(string message)
		{
			msg = message;
		}
		/// <summary>
		/// Gets the message describing the reasons that lead to the exception.
		/// </summary>
		public override string Message
		{
			get
			{
				// Falls back to the base message when a null message was given.
				return msg ?? base.Message;
			}
		}
		private string msg;
	}

	/// <summary>
	/// Provides a cache for client-side secure session.
	/// </summary>
	public class SSLSessionCache : ICloneable
	{
		/// <summary>
		/// Constructs a new instance of the SSLSessionCache class.
		/// </summary>
		public SSLSessionCache()
		{
		}

		#region vars

		private static int clientSessionLifetime = 7200; // 2 hours default
		private static int serverSessionLifetime = 86400; // 24 hours default
		/// <summary>
		/// Byte-array keys depend on this comparer; default equality would match only the same
		/// array instance.
		/// </summary>
		private Dictionary<byte[], SessionStorage.CachedSession> sessionsById = new Dictionary<byte[], SessionStorage.CachedSession>(new ByteArrayComparer()); // id to session info mapping
		private Dictionary<string, SessionStorage.CachedSession> sessionsByHostPort = new Dictionary<string, SessionStorage.CachedSession>(); // host:port to session info mapping
		private object syncRoot = new object(); // sync object

		#endregion

		#region Lifetimes

		/// <summary>
		/// These lifetimes are static, so setting one affects every cache.
		/// </summary>
		internal static int ClientSessionLifetime
		{
			get
			{
				return clientSessionLifetime;
			}
			set
			{
				clientSessionLifetime = value;
			}
		}

		internal static int ServerSessionLifetime
		{
			get
			{
				return serverSessionLifetime;
			}
			set
			{
				serverSessionLifetime = value;
			}
		}

		#endregion

		#region Internal methods for use by the SSLClientStream

		// if the cache already contains a session with the same id, it will be overwritten
		internal void AddSession(SessionStorage.CachedSession session)
		{
			if (session == null) return;

			lock (syncRoot)
			{

				// A session with no host:port is reachable only by id, and one with a null id only
				// by host:port. Overwriting a key does not drop the replaced session's entry under
				// its other key.
				if (!string.IsNullOrEmpty(session.GetHostPort()))
				{
                    sessionsByHostPort[session.GetHostPort()] = session;
                }

				if (session.GetSessionId() != null)
				{
                    sessionsById[session.GetSessionId()] = session;
                }

			}
		}

		// copy the references of the other's session id -> session info 
		// and host:port -> session info to this cache 
		internal void MergeCache(SSLSessionCache other)
		{
			lock (syncRoot)
			{
				// The lock is reentrant, so calling RemoveExpired while already holding syncRoot
				// does not block.
				RemoveExpired();

				// Only the other cache's host:port map is walked, so a session it holds only by id
				// is not copied. Entries are copied without a validity check; only this cache is
				// purged first.
				foreach (KeyValuePair<string, SessionStorage.CachedSession> entry in other.sessionsByHostPort)
				{
					SessionStorage.CachedSession session = entry.Value;
                    if (session != null)
                    {
					    if (!string.IsNullOrEmpty(session.GetHostPort()))
					    {
						    sessionsByHostPort[session.GetHostPort()] = session;
					    }

					    if (session.GetSessionId() != null)
					    {
						    sessionsById[session.GetSessionId()] = session;
					    }
                    }
				} // end for each
			} // end sync lock
		} // end func

		internal void RemoveExpired()
		{

			lock (syncRoot)
			{
	            if (sessionsById.Count > 0)
	            {
		            // Values are copied to an array first, because removing from a dictionary
		            // while enumerating it throws.
		            SessionStorage.CachedSession[] sessions = new SessionStorage.CachedSession[sessionsById.Count];

		            sessionsById.Values.CopyTo(sessions, 0);

		            foreach (SessionStorage.CachedSession session in sessions)
		            {
			            if (session != null && session.IsValid() == false)
			            {
				            if (session.GetSessionId() != null)
				            {
					            sessionsById.Remove(session.GetSessionId());
				            }

				            if (!string.IsNullOrWhiteSpace(session.GetHostPort()))
				            {
					            // remove mapping from host:port to session
					            sessionsByHostPort.Remove(session.GetHostPort());
				            }
			            }
		            } // next
	            } // end if

	            // also purge all hostport -> session mappings
	            if (sessionsByHostPort.Count > 0)
	            {
		            SessionStorage.CachedSession[] hostSessions = new SessionStorage.CachedSession[sessionsByHostPort.Count];
		            sessionsByHostPort.Values.CopyTo(hostSessions, 0);

		            foreach (SessionStorage.CachedSession hostSession in hostSessions)
		            {
			            if (hostSession != null && hostSession.IsValid() == false)
			            {
				            if (!string.IsNullOrWhiteSpace(hostSession.GetHostPort()))
				            {
					            // remove mapping from host:port to session
					            sessionsByHostPort.Remove(hostSession.GetHostPort());
				            }
			            }
		            } // next
	            } // end if
			}
        }

		// get a session from the session cache by session id
		internal SessionStorage.CachedSession GetSessionById(byte[] sessionId)
		{
			if (sessionId == null) {
                return null;
            }

			lock (syncRoot)
			{
				if (sessionsById.TryGetValue(sessionId, out SessionStorage.CachedSession session))
				{
					// Expired or null entries are removed on lookup, together with their host:port
					// mapping.
					if (session != null && session.IsValid() == true) // still valid
					{
						return session;
					}

					// remove it
					sessionsById.Remove(sessionId);

					if (session != null && !string.IsNullOrWhiteSpace(session.GetHostPort()))
					{
						// remove host:port -> session mapping
						sessionsByHostPort.Remove(session.GetHostPort());
					}
				}
			}


			return null;
		}

		// get a session from the session cache by host/port combination
		internal SessionStorage.CachedSession GetSessionByHost(
		    string hostPort)
		{
			// Blank keys are rejected here, while AddSession skips only null or empty ones.
			if (string.IsNullOrWhiteSpace(hostPort))
			{
				return null;
			}

			lock (syncRoot)
			{
				if (sessionsByHostPort.TryGetValue(hostPort, out SessionStorage.CachedSession session) == true)
				{
					if (session != null && session.IsValid() == true)
					{
						return session;
					}
					else
					{
						// remove it
						sessionsByHostPort.Remove(hostPort);

						if (session != null && session.GetSessionId() != null)
						{
							sessionsById.Remove(session.GetSessionId());
						}
					}
				} // end if
				return null;
			}
		}

		internal void Clear()
		{
			lock (syncRoot)
			{
				sessionsById.Clear();
				sessionsByHostPort.Clear();
			}
		}

		#endregion

		#region ICloneable Members

		/// <summary>
		/// create a (shallow) clone of this session cache's current content
		/// in fact, the cloned SSLSessionCache will have a reference to *all* the sessions
		/// available in this cache
		/// </summary>
		/// <returns>a cloned session cache</returns>
		public object Clone()
		{
			lock (syncRoot)
			{
				// The clone shares this cache's dictionaries and lock object rather than copies of
				// them, so adds, removals and Clear on either cache show in both.
				return base.MemberwiseClone();
			}
		}

		#endregion
	} // end class
} // end namespace
