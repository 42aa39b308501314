// Stand-in for the FDT 2 common components: user interface services of the frame (message boxes, progress, DTM windows).
// FDT 2 uses the WPF message box enums (System.Windows); Fdt.Frame.Ui.MessageBox* are the FDT 3 ones.
using System;
using Fdt.Dtm.Functions;

namespace Fdt.Frame.Ui
{
    public interface IFrameUi
    {
        System.Windows.MessageBoxResult ShowMessageBox(string messageBoxText);
        System.Windows.MessageBoxResult ShowMessageBox(string messageBoxText, string caption);
        System.Windows.MessageBoxResult ShowMessageBox(string messageBoxText, string caption, System.Windows.MessageBoxButton button);
        System.Windows.MessageBoxResult ShowMessageBox(string messageBoxText, string caption, System.Windows.MessageBoxButton button, System.Windows.MessageBoxImage icon);
        System.Windows.MessageBoxResult ShowMessageBox(string messageBoxText, string caption, System.Windows.MessageBoxButton button, System.Windows.MessageBoxImage icon, System.Windows.MessageBoxResult defaultResult);
        IProgressUi ShowProgress(string message, CancelEventHandler cancelCallback);
        IAsyncResult BeginOpenDtmUi(UiFunction function, AsyncCallback callback, object asyncState);
        void EndOpenDtmUi(IAsyncResult asyncResult);
        IAsyncResult BeginCloseDtmUi(InvokeId invokeId, AsyncCallback callback, object asyncState);
        void EndCloseDtmUi(IAsyncResult asyncResult);
        IAsyncResult BeginOpenDtmUiModal(UiFunction function, AsyncCallback callback, object asyncState);
        FunctionResult EndOpenDtmUiModal(IAsyncResult asyncResult);
    }
}
