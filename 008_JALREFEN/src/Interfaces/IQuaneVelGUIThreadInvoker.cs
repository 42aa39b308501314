using System;

namespace JALREFEN.Interfaces
{
    /// <summary>
    /// if client has the right and want to handle gui from non gui thread
    /// it may use this interface to avoid threading issues
    /// 
    /// without this strict timeouts for non gui threaded function caused the 
    /// .net framework terminate the programm.
    /// </summary>
    public interface IQuaneVelGUIThreadInvoker
    {
        /// <summary>
        /// Lets code on a worker thread run UI work on the GUI thread; check InvokeRequired first.
        /// </summary>
        System.IAsyncResult BeginInvoke(Delegate dlgt);

        System.IAsyncResult BeginInvoke(Delegate dlgt, params object[] args);

        /// <summary>
        /// Blocks until the delegate has run and returns its result; BeginInvoke does not wait.
        /// </summary>
        object Invoke(Delegate dlgt);

        object Invoke(Delegate dlgt, params object[] args);

        bool InvokeRequired { get; }
    }
}
