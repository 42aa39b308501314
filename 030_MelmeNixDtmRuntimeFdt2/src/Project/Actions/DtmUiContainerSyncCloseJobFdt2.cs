using System;

namespace MelmeNix.DtmRuntime.Fdt2.Project.Actions;

/// <summary>
/// Encapsulates the whole process of closing a DTM UI without changing the executing thread.
/// </summary>
internal class DtmUiContainerSyncCloseJobFdt2
{
    private readonly IDtmUiContainerFdt2 dtmUiContainer;

    /// <summary>
    /// Initializes a new instance of <see cref="DtmUiContainerSyncCloseJobFdt2"/> that encapsulates the close process in one operation.
    /// </summary>
    /// <param name="dtmUiContainer">Container of the currently cleared DTM UI.</param>
    internal DtmUiContainerSyncCloseJobFdt2(IDtmUiContainerFdt2 dtmUiContainer)
    {
        this.dtmUiContainer = dtmUiContainer;
    }

    /// <summary>
    /// Executes the complete close action.
    /// </summary>
    /// <param name="force">True if the UI needs to be closed without consideration of any save procedures.</param>
    /// <returns>A result object that carries information about the DTM UI close action.</returns>
    internal CloseJobResultFdt2 Execute(bool force)
    {
        IAsyncResult endCloseResult;
        try
        {
            // No completion callback is passed. EndCloseRequest blocks the current thread until
            // the close finishes.
            endCloseResult = dtmUiContainer.BeginCloseRequest(force, null, null, null);
        }
        catch (InvalidOperationException)
        {
            //headless DTM may not provide UI
            return new CloseJobResultFdt2 { Result = CloseJobResultFdt2.CloseResult.Closed };
        }
        var dtmUiCloseResult = dtmUiContainer.EndCloseRequest(endCloseResult);
        return dtmUiCloseResult;
    }
}
