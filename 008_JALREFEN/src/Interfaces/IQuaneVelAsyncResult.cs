/*
 * Extends IAsyncResult with a cancellation path made of a capability flag, a requested flag, a
 * bool-returning request method and a Cancel event.
 */
using System;

namespace JALREFEN.Interfaces
{
    public interface IQuaneVelAsyncResult : System.IAsyncResult
    {
        bool CanBeCanceled { get; }

        bool IsCancellationRequested { get; }

        bool RequestCancel();

        event System.ComponentModel.CancelEventHandler Cancel;
    }
}
