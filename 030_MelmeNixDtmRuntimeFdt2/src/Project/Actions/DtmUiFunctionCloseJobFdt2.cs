using System;
using Fdt.Dtm.Ui;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.AsyncCall;
using ProgressCallback = Fdt.ProgressCallback;
using ProgressInfo = Fdt.ProgressInfo;

namespace MelmeNix.DtmRuntime.Fdt2.Project.Actions;

/// <summary>
/// Provides a job that closes an embedded UI.
/// </summary>
internal class DtmUiFunctionCloseJobFdt2 : AsyncJobBase
{
    private readonly CloseJobResultFdt2 result;
    private readonly bool force;
    private IDtmUiFunction uiFunction;
    private ProgressCallback progress;

    /// <summary>
    /// Initializes a new instance of the <see cref="DtmUiFunctionCloseJobFdt2"/> class.
    /// </summary>
    /// <param name="uiFunction">An action function that is called after the host UI is closed.</param>
    /// <param name="force">True if the plugin UI should be closed forcibly.</param>
    /// <param name="progress">Is used to inform the caller about get the progress of the started asynchronous call.</param>
    /// <param name="callback">An optional asynchronous callback, to be called when the job is completed. Will be called on job processor thread.</param>
    /// <param name="asyncState">A user-provided object that distinguishes this particular asynchronous request from other requests. This will be part of the IAsyncResult returned by the job.</param>
    public DtmUiFunctionCloseJobFdt2(IDtmUiFunction uiFunction, bool force, ProgressCallback progress, AsyncCallback callback, object asyncState)
        : base(callback, asyncState)
    {
        if (uiFunction == null)
        {
            throw new ArgumentNullException(nameof(uiFunction));
        }
        this.uiFunction = uiFunction;
        this.force = force;
        this.progress = progress;
        // The result starts as NotEyxecuted until Execute runs.
        result = new CloseJobResultFdt2 { Result = CloseJobResultFdt2.CloseResult.NotEyxecuted};
    }

    public bool Force => force;

    public CloseJobResultFdt2 Result => result;

    protected override void Execute()
    {
        // Progress is forwarded using this job's AsyncState rather than the per-call state.
        void InternalProgressCallback(ProgressInfo info, object state) => progress?.Invoke(info, AsyncState);
        try
        {
            var result = uiFunction.BeginClose(InternalProgressCallback, null, null);
            this.result.FunctionResult = uiFunction.EndClose(result);
            this.result.Result = CloseJobResultFdt2.CloseResult.Closed;
            // Only a successful close always closes the host.
            this.result.CloseHost = true;
        }
        catch (Fdt.FdtCannotCloseUiException exception)
        {
            // A refusal to close is reported as UserAbortion. The host still closes when force is
            // set.
            this.result.Result = CloseJobResultFdt2.CloseResult.UserAbortion; 
            this.result.Info = exception.Message;
            this.result.CloseHost = force;
        }
        catch (Exception exception)
        {
            this.result.Result = CloseJobResultFdt2.CloseResult.Error; 
            this.result.Info = exception.Message;
            // Any other failure is reported as Error and is not rethrown. The host follows force
            // here too.
            this.result.CloseHost = force;
        }
    }
}
