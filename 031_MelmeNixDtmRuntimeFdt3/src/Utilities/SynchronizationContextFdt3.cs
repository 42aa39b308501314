using System;
using System.Collections.Concurrent;
using System.Threading;

namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// The frame's user interface thread as the FDT 3 runtime's web UI containers use it (ISynchronizationContext):
    /// the Windows Forms or WPF synchronization context of the thread that started the runtime, or, without one
    /// (a program without user interface, a test), a thread of its own that runs the posted actions in order.
    /// (The frame registered its own.)
    /// </summary>
    internal sealed class SynchronizationContextFdt3 : ISynchronizationContext, IDisposable
    {
        private readonly SynchronizationContext uiContext;
        private readonly Thread uiThread;
        private readonly BlockingCollection<Action> queue;

        public SynchronizationContextFdt3()
        {
            SynchronizationContext current = SynchronizationContext.Current;
            string contextType = current?.GetType().FullName;
            if (contextType == "System.Windows.Forms.WindowsFormsSynchronizationContext" || contextType == "System.Windows.Threading.DispatcherSynchronizationContext")
            {
                uiContext = current;
                uiThread = Thread.CurrentThread;
                return;
            }

            queue = new BlockingCollection<Action>();
            uiThread = new Thread(RunQueue) { IsBackground = true, Name = "FDT 3 runtime UI" };
            uiThread.SetApartmentState(ApartmentState.STA);
            uiThread.Start();
        }

        public bool HasAccess => Thread.CurrentThread == uiThread;

        public void Post(Action action)
        {
            if (uiContext != null)
            {
                uiContext.Post(_ => action(), null);
            }
            else
            {
                queue.Add(action);
            }
        }

        public void Send(Action action)
        {
            if (HasAccess)
            {
                action();
                return;
            }

            if (uiContext != null)
            {
                uiContext.Send(_ => action(), null);
                return;
            }

            Exception error = null;
            using (var done = new ManualResetEvent(false))
            {
                queue.Add(() =>
                {
                    try
                    {
                        action();
                    }
                    catch (Exception ex)
                    {
                        error = ex;
                    }
                    finally
                    {
                        done.Set();
                    }
                });
                done.WaitOne();
            }

            if (error != null)
            {
                throw new InvalidOperationException(error.Message, error);
            }
        }

        public void Dispose()
        {
            queue?.CompleteAdding();
        }

        private void RunQueue()
        {
            foreach (Action action in queue.GetConsumingEnumerable())
            {
                try
                {
                    action();
                }
                catch (Exception)
                {
                    // a posted action reports its own failures (the web UI container catches them)
                }
            }
        }
    }
}
