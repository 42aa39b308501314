/*
 * Runs one command function asynchronously and lets a caller either wait for it or be notified.
 * BeginExecute marks a progress operation as started on the DTM container and starts the executor
 * with two callbacks. ProgressCallback forwards progress reports to the container's events.
 * AsyncCallback ends the call, keeps the result or exception, stops the progress operation, sets
 * the wait handle and calls the finished handler once. EndExecute waits on the handle that
 * BeginExecute creates, so BeginExecute must run first.
 */
using System;
using System.Threading;
using Fdt;
using Fdt.Dtm.Functions;
using MelmeNix.Runtime.ComponentImplementation.Utilities.AsyncCall;
using MelmeNix.Runtime.Fdt2Runtime.Project.Ui;

namespace MelmeNix.Runtime.Fdt2Runtime.Project.Actions
{
    internal class Fdt2ExecuteFunctionJob : IDisposable
    {
        private object _syncLock = new object();

        private ICommandFunction _commandFunctionExecutor;
        private int _functionId;
        private ManualResetEvent _done;
        private FunctionResult _functionResult;
        private FdtList<FunctionArgument> _parameters;
        private FunctionFinishedHandler _onDone;
        private IAsyncResult _asyncResult;
        private Exception _executionException;
        private Fdt2DtmContainer _dtmContainer;

        public Fdt2ExecuteFunctionJob(ICommandFunction commandFunctionExecutor, int functionId, FdtList<FunctionArgument> parameters, Fdt2DtmContainer dtmContainer)
        {
            if (commandFunctionExecutor == null)
                throw new ArgumentNullException("commandFunctionExecutor");
            _commandFunctionExecutor = commandFunctionExecutor;
            _functionId = functionId;
            _parameters = parameters;
            _dtmContainer = dtmContainer;
        }

        public void BeginExecute(FunctionFinishedHandler jobDone)
        {
            _done = new ManualResetEvent(false);
            _onDone = jobDone;

            _dtmContainer.OnDtmProgressOperationStarted();

            // Holding the lock while _asyncResult is stored makes a concurrent Cancel wait until
            // the async result exists.
            lock (_syncLock)
            {
                _asyncResult = _commandFunctionExecutor.BeginExecute(_functionId, _parameters, ProgressCallback, AsyncCallback, null);
            }
        }

        public FunctionResult EndExecute()
        {
            // A ManualResetEvent stays set, so repeated calls return at once with the same result
            // or rethrown exception.
            _done.WaitOne();

            if (_executionException != null)
                throw _executionException;

            return _functionResult;
        }

        public void Cancel()
        {
            lock (_syncLock)
            {
                ICommandFunction executor = _commandFunctionExecutor;
                if (executor != null)
                    executor.CancelExecute(_asyncResult);
            }
        }

        private void AsyncCallback(IAsyncResult asyncResult)
        {
            bool success = false;
            try
            {
                _functionResult = _commandFunctionExecutor.EndExecute(asyncResult);
                success = true;
            }
            catch (Exception ex)
            {
                _executionException = ex;
            }
            finally
            {
                // This pairs with OnDtmProgressOperationStarted in BeginExecute, whether
                // EndExecute returned or threw.
                _dtmContainer.OnDtmProgressOperationStopped();
            }

            // The handle is set before the handler runs, so a thread blocked in EndExecute can
            // resume while the handler is still executing.
            _done.Set();

            if (_onDone != null)
            {
                _onDone(_functionId, success, _functionResult);
                _onDone = null;
            }
            // Dropping the executor makes any later Cancel do nothing.
            Cleanup();
        }

        private void Cleanup()
        {
            _commandFunctionExecutor = null;
            _onDone = null;
        }

        private void ProgressCallback(ProgressInfo progressinfo, object asyncState)
        {
            _dtmContainer.Events.OnDtmProgress(this, _dtmContainer.DtmId, 
                progressinfo.PercentComplete, progressinfo.Message, true);
        }

        public void Dispose()
        {
            if (_done != null)
                _done.Close();
        }
    }
}
