using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using System;
using System.Threading;

namespace ReceiveState;

/// <summary>
/// One signal shared by ready, closed and error. The state fields tell a waiter which of them
/// happened.
/// </summary>
internal abstract class ReceiveStateBase
{
	public virtual void SetClosed()
	{
		State = ReceiverState.Closed;
		ReceivedSignal.Set();
	}

	public virtual void SetError(string message)
	{
		ErrorMessage = message;
		State = ReceiverState.Error;
		ReceivedSignal.Set();
	}

	public virtual void SetError(Exception error)
	{
		Failure = error;
		State = ReceiverState.Error;
		ReceivedSignal.Set();
	}

	public virtual void SetReady()
	{
		State = ReceiverState.Ready;
		ReceivedSignal.Set();
	}

	public WaitHandle GetWaitHandle()
	{
		return ReceivedSignal;
	}

	public ReceiverState GetState()
	{
		return State;
	}

	public string GetErrorMessage()
	{
		return ErrorMessage;
	}

	public Exception GetFailure()
	{
		return Failure;
	}

	/// <summary>
	/// The event is manual-reset, so it is cleared after each wait to re-arm it. A Set that lands
	/// between the wait and the Reset is lost.
	/// </summary>
	public void WaitForSignal()
	{
		ReceivedSignal.WaitOne();
		ReceivedSignal.Reset();
	}

	/// <summary>
	/// Returns false on timeout. The event is reset in either case.
	/// </summary>
	public bool WaitWithTimeout(int timeout)
	{
		bool signalled = ReceivedSignal.WaitOne(timeout, exitContext: false);
		ReceivedSignal.Reset();
		return signalled;
	}

	protected ReceiveStateBase()
	{
		ReceivedSignal = new ManualResetEvent(initialState: false);
	}

	protected ManualResetEvent ReceivedSignal;

	protected ReceiverState State;

	protected string ErrorMessage;

	protected Exception Failure;
}
