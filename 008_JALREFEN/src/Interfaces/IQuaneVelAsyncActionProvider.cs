/*
 * A long-running action with a caption, started through BeginStartAction/EndStartAction and
 * reporting text through MessageEvent.
 */
using System;

namespace JALREFEN.Interfaces
{
    public interface IQuaneVelAsyncActionProvider : JALREFEN.Interfaces.IQuaneVelDescriptor
    {
        System.IAsyncResult BeginStartAction(AsyncCallback callback, object state);

        bool EndStartAction(System.IAsyncResult asyncResult);

        /// <summary>
        /// Takes the IAsyncResult returned by BeginStartAction.
        /// </summary>
        void CancelAction(System.IAsyncResult asyncResult);

        string Caption { get;}

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventMessageArgs> MessageEvent;
    }
}
