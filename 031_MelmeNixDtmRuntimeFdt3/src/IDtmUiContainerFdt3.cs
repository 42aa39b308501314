using System;
using Fdt;
using Fdt.Dtm.Functions;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// A user interface function of an FDT 3 DTM opened in the frame.
    /// </summary>
    public interface IDtmUiContainerFdt3 : IDisposable
    {
        event Action<Guid, FunctionResult> UiClosed;

        Guid InvokeId { get; }

        UiFunction Function { get; }

        void Initialize();

        void AsyncInitializeAndExecute(bool? hasProgressIndicator);

        void Execute(bool? hasProgressIndicator);

        IAsyncResult BeginCloseRequest(bool isConfirmed, ProgressCallback callback, AsyncCallback asyncCallback, object asyncState);

        CloseJobResultFdt3 EndCloseRequest(IAsyncResult asyncResult);

        void RequestFocus();
    }
}
