/*
 * Async result that adds one AsyncState slot to its base, read and replaced through State and
 * SetState without checks or locking.
 */
using System;
using gciRRNVSI4uHU13lj5x;
using qgk5rXsgX9hEYwVuW68;

namespace Ssh.Async
{
	internal class ConnectionAsyncResult : AsyncResultBase
	{
		private AsyncState state;

		internal ConnectionAsyncResult(AsyncCallback callback, object userState, object owner)
			: base(callback, userState, owner)
		{
		}

		public AsyncState State()
		{
			return state;
		}

		public void SetState(AsyncState value)
		{
			state = value;
		}
	}
}
