/*
 * Records a receiver's state (ready, closed, or error with a message or an exception) and wakes
 * waiting threads through a manual-reset event. Each state change adds one pending signal, and
 * each completed wait consumes one. The event is reset only when the count reaches zero, so
 * several changes raised before a wait still leave it signalled.
 */
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
using System;
using System.Threading;

namespace ReceiveState;

internal abstract class ReceiveStateBase
{
	public virtual void SetClosed()
	{
		State = ReceiverState.Closed;
		RaiseSignal();
	}

	public virtual void SetError(string message)
	{
		ErrorMessage = message;
		State = ReceiverState.Error;
		RaiseSignal();
	}

	public virtual void SetError(Exception error)
	{
		Failure = error;
		State = ReceiverState.Error;
		RaiseSignal();
	}

	public virtual void SetReady()
	{
		State = ReceiverState.Ready;
		RaiseSignal();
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
	/// The event is manual-reset, so it is cleared after each wait, once no signal is pending, to
	/// re-arm it.
	/// </summary>
	public void WaitForSignal()
	{
		ReceivedSignal.WaitOne();
		ConsumeSignal();
	}

	/// <summary>
	/// Returns false on timeout. A received signal is consumed.
	/// </summary>
	public bool WaitWithTimeout(int timeout)
	{
		bool signalled = ReceivedSignal.WaitOne(timeout, exitContext: false);
		if (signalled)
		{
			ConsumeSignal();
		}
		return signalled;
	}

	private void RaiseSignal()
	{
		lock (signalLock)
		{
			// Counting under the lock stops a Set that races with a consume from being lost. For
			// example, two raises followed by one wait leave the count at 1 and the event still
			// set.
			pendingSignals++;
			ReceivedSignal.Set();
		}
	}

	private void ConsumeSignal()
	{
		lock (signalLock)
		{
			if (pendingSignals > 0)
			{
				pendingSignals--;
			}
			if (pendingSignals == 0)
			{
				ReceivedSignal.Reset();
			}
		}
	}

	protected ReceiveStateBase()
	{
		ReceivedSignal = new ManualResetEvent(initialState: false);
	}

	protected ManualResetEvent ReceivedSignal;

	private readonly object signalLock = new object();

	private int pendingSignals;

	protected ReceiverState State;

	protected string ErrorMessage;

	protected Exception Failure;
}
