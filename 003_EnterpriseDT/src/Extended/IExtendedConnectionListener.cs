/*
 * Adds start and stop notifications to the connection listener callbacks.
 */
using Listening;
namespace Extended {
	internal interface IExtendedConnectionListener : IConnectionListener {
		void    OnStart();
		void    OnStop();
	}
}
