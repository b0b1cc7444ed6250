using System;
using System.ComponentModel;
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.Threading;

namespace Briderix.CalriTo.Zip
{
	/// <summary>
	/// Runs the archive's operations: blocking calls (InvokeAndWait), asynchronous Begin... calls
	/// on a worker thread that report their end through a completion delegate, and the raising of
	/// events, marshalled through SynchronizingObject when one is set.
	/// </summary>
	internal class AsyncInvoker
	{
		private object owner;
		private ISynchronizeInvoke synchronizingObject;
		private bool doEvents = true;
		private bool aborting;
		private int busyCount;
		private EventHandler busyChanged;

		public AsyncInvoker(object owner)
		{
			this.owner = owner;
		}

		public ISynchronizeInvoke SynchronizingObject
		{
			get { return synchronizingObject; }
			set { synchronizingObject = value; }
		}

		public bool DoEvents
		{
			get { return doEvents; }
			set { doEvents = value; }
		}

		public bool Aborting
		{
			get { return aborting; }
		}

		public bool Busy
		{
			get { return busyCount > 0; }
		}

		public event EventHandler BusyChanged
		{
			add { lock (this) busyChanged += value; }
			remove { lock (this) busyChanged -= value; }
		}

		private void EnterBusy()
		{
			if (Interlocked.Increment(ref busyCount) == 1) RaiseEvent(busyChanged, EventArgs.Empty, false);
		}

		private void LeaveBusy()
		{
			if (Interlocked.Decrement(ref busyCount) == 0) RaiseEvent(busyChanged, EventArgs.Empty, false);
		}

		/// <summary>
		/// Runs worker and returns when it is done; its error is thrown as a ZipException. When
		/// DoEvents is set and the caller runs a Windows Forms message loop, the work runs on another
		/// thread while the caller keeps processing its messages.
		/// </summary>
		public void InvokeAndWait(Delegate worker, object[] args)
		{
			EnterBusy();
			try
			{
				if (doEvents && System.Windows.Forms.Application.MessageLoop)
				{
					Exception error = null;
					Thread thread = new Thread(delegate ()
					{
						try
						{
							Run(worker, args);
						}
						catch (Exception ex)
						{
							error = ex;
						}
					});
					thread.IsBackground = true;
					thread.Start();
					while (!thread.Join(20))
					{
						System.Windows.Forms.Application.DoEvents();
					}
					if (error != null) ExceptionDispatchInfo.Capture(error).Throw();
				}
				else
				{
					Run(worker, args);
				}
			}
			finally
			{
				LeaveBusy();
			}
		}

		/// <summary>
		/// The blocking form used by an item's own Unzip.
		/// </summary>
		public void InvokeEnd(Delegate worker, object[] args)
		{
			InvokeAndWait(worker, args);
		}

		/// <summary>
		/// Starts worker on another thread and returns at once; when it ends, completion is called
		/// with (null, state, the ZipException or null).
		/// </summary>
		public IAsyncResult InvokeAndReturn(Delegate worker, Delegate completion, object state, object[] args)
		{
			AsyncOperation operation = new AsyncOperation(state);
			EnterBusy();
			Thread thread = new Thread(delegate ()
			{
				ZipException error = null;
				try
				{
					Run(worker, args);
				}
				catch (Exception ex)
				{
					error = ZipException.From(ex);
				}
				finally
				{
					LeaveBusy();
				}
				try
				{
					if (completion != null) completion.DynamicInvoke(new object[] { null, state, error });
				}
				finally
				{
					operation.Complete();
				}
			});
			thread.IsBackground = true;
			thread.Start();
			return operation;
		}

		/// <summary>
		/// The asynchronous form used by an item's BeginUnzip: the worker's arguments are first and
		/// then rest without its last element, which is the state.
		/// </summary>
		public IAsyncResult BeginInvoke(Delegate worker, Delegate completion, object first, object[] rest)
		{
			object state = rest.Length > 0 ? rest[rest.Length - 1] : null;
			object[] args = new object[worker.Method.GetParameters().Length];
			args[0] = first;
			for (int i = 0; i + 1 < rest.Length && i + 1 < args.Length; i++) args[i + 1] = rest[i];
			return InvokeAndReturn(worker, completion, state, args);
		}

		private void Run(Delegate worker, object[] args)
		{
			aborting = false;
			// A missing trailing argument is passed as its default (null, false).
			ParameterInfo[] parameters = worker.Method.GetParameters();
			object[] callArgs = new object[parameters.Length];
			for (int i = 0; i < callArgs.Length; i++)
			{
				object value = (args != null && i < args.Length) ? args[i] : null;
				if (value == null && parameters[i].ParameterType.IsValueType) value = Activator.CreateInstance(parameters[i].ParameterType);
				callArgs[i] = value;
			}
			try
			{
				worker.DynamicInvoke(callArgs);
			}
			catch (TargetInvocationException ex)
			{
				Exception inner = ex.InnerException;
				if (inner is ZipException) ExceptionDispatchInfo.Capture(inner).Throw();
				throw ZipException.From(inner);
			}
		}

		/// <summary>
		/// Raises an event to handler with the owner as sender. Through a SynchronizingObject the
		/// call waits for the handler only when wait is set.
		/// </summary>
		public void RaiseEvent(Delegate handler, EventArgs e, bool wait)
		{
			if (handler == null) return;
			object[] args = new object[] { owner, e };
			ISynchronizeInvoke sync = synchronizingObject;
			if (sync != null && sync.InvokeRequired)
			{
				if (wait) sync.Invoke(handler, args);
				else sync.BeginInvoke(handler, args);
				return;
			}
			try
			{
				handler.DynamicInvoke(args);
			}
			catch (TargetInvocationException ex)
			{
				ExceptionDispatchInfo.Capture(ex.InnerException).Throw();
			}
		}

		private class AsyncOperation : IAsyncResult
		{
			private object state;
			private ManualResetEvent done = new ManualResetEvent(false);
			private volatile bool completed;

			public AsyncOperation(object state)
			{
				this.state = state;
			}

			public void Complete()
			{
				completed = true;
				done.Set();
			}

			public object AsyncState { get { return state; } }
			public WaitHandle AsyncWaitHandle { get { return done; } }
			public bool CompletedSynchronously { get { return false; } }
			public bool IsCompleted { get { return completed; } }
		}
	}
}
