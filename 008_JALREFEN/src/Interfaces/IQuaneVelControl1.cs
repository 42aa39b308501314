/*
 * Adds a Begin/End pair for showing the control, and an unload-request event with cancellable
 * arguments.
 */
using System;

namespace JALREFEN.Interfaces
{
    public interface IQuaneVelControl1: JALREFEN.Interfaces.IQuaneVelControl
    {
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventCancelBaseArgs> RequestUnloadEvent;

        System.IAsyncResult BeginShow(AsyncCallback callback, object state);

        void EndShow(System.IAsyncResult asyncResult);
    }
}
