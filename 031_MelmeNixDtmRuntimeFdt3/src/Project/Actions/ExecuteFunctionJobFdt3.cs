/*
 * Runs one command function of an FDT 3 DTM asynchronously. The constructor captures the command,
 * the function id, the arguments and the container. BeginExecute marks a progress operation as
 * started on the container, forwards each progress report to the container's events, and marks the
 * operation as stopped again. It ends by handing the function id, a success flag and the result to
 * the caller's callback.
 */
using System;
using Fdt;
using Fdt.Dtm.Functions;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3.Project.Actions
{
    /// <summary>
    /// Executes a command function of an FDT 3 DTM and reports its end to the container.
    /// </summary>
    internal class ExecuteFunctionJobFdt3
    {
        private readonly ICommandFunction _command;
        private readonly int _functionId;
        private readonly FdtList<FunctionArgument> _args;
        private readonly IDtmContainerFdt3 _dtmContainer;

        public ExecuteFunctionJobFdt3(ICommandFunction command, int functionId, FdtList<FunctionArgument> args, IDtmContainerFdt3 dtmContainer)
        {
            // Only the command is checked here; a null container fails only later, on its first
            // use in BeginExecute.
            _command = command ?? throw new ArgumentNullException(nameof(command));
            _functionId = functionId;
            _args = args;
            _dtmContainer = dtmContainer;
        }

        /// <summary>
        /// Starts the function; the callback gets the function id, whether it succeeded and its result.
        /// </summary>
        public void BeginExecute(Action<int, bool, FunctionResult> completionCallback)
        {
            _dtmContainer.OnDtmProgressOperationStarted();
            _command.BeginExecute(_functionId, _args, (progressInfo, state) =>
            {
                ((DTMProxyEvents)_dtmContainer.Events).OnDtmProgress(this, _dtmContainer.DtmId, progressInfo.PercentComplete, progressInfo.Message, true);
            }, result =>
            {
                // An exception from EndExecute is logged rather than rethrown, so the callback
                // still runs, with succeeded false and a null result.
                var succeeded = false;
                FunctionResult functionResult = null;
                try
                {
                    functionResult = _command.EndExecute(result);
                    succeeded = true;
                }
                catch (Exception exception)
                {
                    _dtmContainer.LogDtmEvent(LogEventTypeEnum.Error, exception.Message, exception);
                }
                finally
                {
                    ((DTMProxyEvents)_dtmContainer.Events).OnDtmProgress(this, _dtmContainer.DtmId, 100, string.Empty, false);
                    // This is in the finally block, after the closing 100 percent report, so the
                    // operation is stopped whether EndExecute returned or threw.
                    _dtmContainer.OnDtmProgressOperationStopped();
                }

                completionCallback?.Invoke(_functionId, succeeded, functionResult);
            }, null);
        }
    }
}
