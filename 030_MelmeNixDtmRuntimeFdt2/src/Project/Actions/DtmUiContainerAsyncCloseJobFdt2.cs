using System;

namespace MelmeNix.DtmRuntime.Fdt2.Project.Actions;

/// <summary>
/// Encapsulates the steps that are necessary to close a DTM UI asynchronously.
/// </summary>
internal class DtmUiContainerAsyncCloseJobFdt2
{
    private IAsyncResult endCloseResult;
    private readonly IDtmUiContainerFdt2 dtmUiContainer;
    private Action<CloseJobResultFdt2> asyncFinish;
    private CloseJobResultFdt2 finishResult;

    /// <summary>
    /// Initializes a new instance of <see cref="DtmUiContainerAsyncCloseJobFdt2"/> class that encapsulates the steps that are
    /// necessary to close a DTM UI asynchronously.
    /// </summary>
    /// <param name="dtmUiContainer">Container of the currently cleared DTM UI.</param>
    internal DtmUiContainerAsyncCloseJobFdt2(IDtmUiContainerFdt2 dtmUiContainer)
    {
        this.dtmUiContainer = dtmUiContainer;
    }

    /// <summary>
    /// Starts the close action.
    /// </summary>
    /// <param name="force">True if the UI needs to be closed without consideration of any save procedures.</param>
    /// <param name="asyncFinished">An <see cref="Action{closeResult}"/> function that is called when the close job has been finished.</param>
    internal void Start(bool force, Action<CloseJobResultFdt2> asyncFinished = null)
    {
        // The callback is stored before BeginCloseRequest, because InternalEndCloseRequest may run
        // before that call returns.
        asyncFinish = asyncFinished;
        try
        {
            endCloseResult = dtmUiContainer.BeginCloseRequest(force, null, InternalEndCloseRequest, null);
        }
        catch (InvalidOperationException)
        {
            //headless DTM may not provide UI
            finishResult = new CloseJobResultFdt2 { Result = CloseJobResultFdt2.CloseResult.Closed};
            asyncFinish?.Invoke(finishResult);
        }
    }

    /// <summary>
    /// Wait for the job completion.
    /// </summary>
    /// <returns>The result of the close job.</returns>
    internal CloseJobResultFdt2 WaitForFinish()
    {
        var dtmUiCloseResult = FinishEndCloseResult(endCloseResult);
        return dtmUiCloseResult;
    }

    /// <summary>
    /// Is called when the DTM UI close action has completed and passes its result to the finish action.
    /// </summary>
    /// <param name="result">The AsyncResult of the DTM UI close action.</param>
    private void InternalEndCloseRequest(IAsyncResult result)
    {
        if (asyncFinish != null)
        {
            var closeResult = FinishEndCloseResult(result);
            asyncFinish(closeResult);
        }
    }

    /// <summary>
    /// Is the code that is used to complete the last steps of ending a DTM UI close action.
    /// </summary>
    /// <param name="result">The AsyncResult of the DTM UI close action.</param>
    /// <returns>A result object that carries information about the DTM UI close action.</returns>
    private CloseJobResultFdt2 FinishEndCloseResult(IAsyncResult result)
    {
        // Caches the first result, so the callback and WaitForFinish can both call this while
        // EndCloseRequest runs once. The check and the assignment are not synchronized.
        return finishResult ?? (finishResult = dtmUiContainer.EndCloseRequest(result));
    }
}
