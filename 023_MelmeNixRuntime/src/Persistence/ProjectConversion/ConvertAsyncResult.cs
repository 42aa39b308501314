/*
 * Carries the state of an asynchronous project conversion through the IAsyncResult pattern: the
 * caller's state, the progress and completion callbacks, and settable completion, cancel and
 * success flags. The wait handle is a manual-reset event that starts unsignaled, so once set it
 * stays set.
 */
using System;
using System.Threading;

namespace MelmeNix.Runtime.Persistence.ProjectConversion {
    internal class ConvertAsyncResult : IAsyncResult
    {
        public ConvertAsyncResult(object asyncState, Fdt.ProgressCallback progress,
            AsyncCallback callback)
        {
            AsyncState = asyncState;
            AsyncWaitHandle = new ManualResetEvent(false);

            Progress = progress;
            AsyncCallback = callback;
        }

        public object AsyncState { get; private set; }

        public WaitHandle AsyncWaitHandle { get; private set; }

        public bool CompletedSynchronously { get; set; }

        public bool IsCompleted { get; set; }

        public bool Canceled { get; set; }

        public AsyncCallback AsyncCallback { get; private set; }

        public Fdt.ProgressCallback Progress { get; private set; }

        public bool Success { get; set; }
    }
}
