using System;
using System.Linq;
using Fdt;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Ui;
using MelmeNix.DtmRuntime.Fdt2.Project.Ui;
using MelmeNix.Runtime.Utilities.AsyncCall;

namespace MelmeNix.DtmRuntime.Fdt2.Project.Actions
{
#if OLDER_COPY // older copy, 030 builds Project/Actions/DtmUiContainerAsyncCloseJobFdt2.cs
    /// <summary>
    /// Implements environment internal job to safely close the DTM GUI function.
    /// Class is not thread-safe (assumption that calls are serialized already by caller).
    /// </summary>
    internal class Fdt2UiContainerAsyncCloseJob
    {
        /// <summary>
        /// This stays null when BeginCloseRequest threw. In that case GetCloseResult returns the
        /// preset Closed result and never calls EndCloseRequest.
        /// </summary>
        private IAsyncResult _asyncResult;
        private readonly Fdt2UiContainer _uiContainer;
        private Action<Fdt2CloseJobResult> _onClosed;
        private Fdt2CloseJobResult _closeResult;


        internal Fdt2UiContainerAsyncCloseJob(Fdt2UiContainer uiContainer)
        {
            _uiContainer = uiContainer;
        }

        internal void Start(bool force, Action<Fdt2CloseJobResult> onClosed = null)
        {
            _onClosed = onClosed;
            try
            {
                _asyncResult = _uiContainer.BeginCloseRequest(force, null, AsyncCallback, null);
            }
            catch (InvalidOperationException)
            {
                // An invalid state, typically a container already closing or closed, is reported
                // as Closed and passed to the onClosed callback.
                _closeResult = new Fdt2CloseJobResult { Result = Fdt2CloseJobResult.CloseResult.Closed };
                _onClosed?.Invoke(_closeResult);
            }
        }

        internal Fdt2CloseJobResult WaitForFinish()
        {
            return GetCloseResult(_asyncResult);
        }

        private void AsyncCallback(IAsyncResult ar)
        {
            if (_onClosed != null)
            {
                Fdt2CloseJobResult closeResult = GetCloseResult(ar);
                _onClosed(closeResult);
            }
        }

        private Fdt2CloseJobResult GetCloseResult(IAsyncResult ar)
        {
            // The result is cached, so a WaitForFinish call after the callback does not end the
            // same job twice.
            return _closeResult ?? (_closeResult = _uiContainer.EndCloseRequest(ar));
        }
    }
#endif

#if OLDER_COPY // older copy, 030 builds Project/Actions/DtmUiContainerSyncCloseJobFdt2.cs
    /// <summary>
    /// Implements environment internal job to safely close the DTM GUI synchronously.
    /// </summary>
    internal class Fdt2UiContainerSyncCloseJob
    {
        private readonly Fdt2UiContainer _uiContainer;


        internal Fdt2UiContainerSyncCloseJob(Fdt2UiContainer uiContainer)
        {
            _uiContainer = uiContainer;
        }

        internal Fdt2CloseJobResult Execute(bool force)
        {
            IAsyncResult ar;
            try
            {
                ar = _uiContainer.BeginCloseRequest(force, null, null, null);
            }
            catch (InvalidOperationException)
            {
                // An InvalidOperationException from BeginCloseRequest means the container is not
                // in UiCreated, and this is reported as already closed.
                Fdt2CloseJobResult result = new Fdt2CloseJobResult { Result = Fdt2CloseJobResult.CloseResult.Closed };
                return result;
            }
            return _uiContainer.EndCloseRequest(ar);
        }
    }
#endif

    /// <summary>
    /// Result information object returned from EndCloseRequest.
    /// </summary>
    public class CloseJobResultFdt2
    {
        public enum CloseResult
        {
            Undefined = 0,
            /// <summary>
            /// UI function was closed successful.
            /// </summary>
            Closed = 1,

            /// <summary>
            /// The DTM UI denied to be closed.
            /// </summary>
            CanceledByUi = 2,
            /// <summary>
            /// Unexpected system or DTM error was thrown.
            /// </summary>
            UiHasThrownUnexpectedException = 3,
            /// <summary>
            /// A window the DTM UI has opened blocks the close (it cannot be forced).
            /// </summary>
            OpenWindowBlocked = 4,

            // The same results under the names the newer close jobs (030) use.
            NotEyxecuted = Undefined,
            UserAbortion = CanceledByUi,
            FrameRefusedToClose = CanceledByUi,
            Error = UiHasThrownUnexpectedException,
            CloseFailed = UiHasThrownUnexpectedException
        }
        public CloseResult Result { get; set; }
        /// <summary>
        /// Additional result data returned from DTM UI function.
        /// </summary>
        public FunctionResult FunctionResult { get; set; }
        public string Info { get; set; }
        public bool CloseHost { get; set; }
    }

#if OLDER_COPY // older copy, 030 builds Project/Actions/DtmUiFunctionCloseJobFdt2.cs
    internal class Fdt2UiFunctionCloseJob : AsyncJobBase
    {
        private readonly Fdt2CloseJobResult _result;

        private readonly bool _force;
        private IDtmUiFunction _dtmUiFunction;
        private ProgressCallback _progressCallback;

        public Fdt2UiFunctionCloseJob(IDtmUiFunction dtmUiFunction, bool force, ProgressCallback progressCallback, AsyncCallback asyncCallback, object asyncState)
            : base(asyncCallback, asyncState)
        {
            if (dtmUiFunction == null)
                throw new ArgumentNullException("dtmUiFunction");
            _dtmUiFunction = dtmUiFunction;
            _force = force;
            _progressCallback = progressCallback;

            // The result starts as Undefined and is overwritten on every path that Execute
            // completes.
            _result = new Fdt2CloseJobResult { Result = Fdt2CloseJobResult.CloseResult.Undefined };
        }

        public bool Force { get { return _force; } }

        public Fdt2CloseJobResult Result { get { return _result; } }

        protected override void Execute()
        {
            try
            {
                IAsyncResult ia = _dtmUiFunction.BeginClose(ProgressCallback, null, null);
                _result.FunctionResult = _dtmUiFunction.EndClose(ia);
                _result.Result = Fdt2CloseJobResult.CloseResult.Closed;
                _result.CloseHost = true;
            }
            catch (FdtCannotCloseUiException ex)
            {
                _result.Result = Fdt2CloseJobResult.CloseResult.CanceledByUi;
                _result.Info = ex.Message;
                // Whether the host is still closed after a refusal or an error depends only on the
                // force flag.
                _result.CloseHost = _force;
                return;
            }
            catch (Exception ex)
            {
                _result.Result = Fdt2CloseJobResult.CloseResult.UiHasThrownUnexpectedException;
                _result.Info = ex.Message;
                _result.CloseHost = _force;
                return;
            }
        }

        private void ProgressCallback(ProgressInfo progressInfo, object asyncState)
        {
            if (_progressCallback != null)
                _progressCallback(progressInfo, AsyncState);
        }
    }
#endif
}
