/*
 * Describes one opened UI function, identified by a Guid InvokeId, whose UiClosed event carries
 * that Guid and a FunctionResult. Closing uses the Begin/End asynchronous pattern: the
 * IAsyncResult from BeginCloseRequest is passed to EndCloseRequest, which yields a
 * CloseJobResultFdt2.
 */
using System;
using Fdt;
using Fdt.Dtm.Functions;
using MelmeNix.DtmRuntime.Fdt2.Project.Actions;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// A user interface function of an FDT 2 DTM opened in the frame.
    /// </summary>
    public interface IDtmUiContainerFdt2 : IDisposable
    {
        event Action<Guid, FunctionResult> UiClosed;

        Guid InvokeId { get; }

        UiFunction Function { get; }

        bool IsFrameRefuseToOpen { get; }

        void Initialize();

        void AsyncInitializeAndExecute(bool? show);

        void Execute(bool? show);

        IAsyncResult BeginCloseRequest(bool force, ProgressCallback progressCallback, AsyncCallback callback, object asyncState);

        CloseJobResultFdt2 EndCloseRequest(IAsyncResult asyncResult);
    }
}
