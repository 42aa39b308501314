using System;
using System.Threading;
using JALREFEN.Enumerations;

namespace JALREFEN.Interfaces
{
    /// <summary>
    /// Extension of IQuaneVelWindow. It adds a verbose unload that can be cancelled, and a
    /// cancellation token that progress windows use to let services cancel work running under them.
    /// </summary>
    public interface IQuaneVelWindow1 : IQuaneVelWindow
    {
        /// <summary>
        /// Unload overload with a verbose flag. The IAsyncResult it returns is what CancelUnload
        /// expects, and the result is still collected with EndUnload.
        /// </summary>
        IAsyncResult BeginUnload(string invokeid, bool verbose, AsyncCallback callback, object state);
        /// <summary>
        /// Tries to cancel a pending unload identified by the result of a BeginUnload call. It
        /// returns whether the cancel took effect. An unload that has already completed cannot be
        /// cancelled.
        /// </summary>
        bool CancelUnload(IAsyncResult result);
        /// <summary>
        /// A value representing the cancellation token associated with this instance. Only valid for QuaneVelEnumWindowTyp.Progress windows.
        /// </summary>
        /// <remarks>
        /// QuaneVelEnumWindowTyp.Progress window is created from application or via QuaneVelUIKernel.BeginShowNonModalProgressWindow method
        /// QuaneVelEnumWindowTyp.ModalWindow window is created from driver (DTM) using QuaneVelUIKernel.BeginShowModalWindow method. 
        /// QuaneVel services can cancel driver works using cancellation token provided by the method QuaneVelUIKernel.BeginShowNonModalProgressWindow.
        /// </remarks>
        CancellationToken ProgressCancellationToken { get; }
    }
}
