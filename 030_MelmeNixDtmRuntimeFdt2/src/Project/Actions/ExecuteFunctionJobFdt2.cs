using System;
using System.Threading;
using Fdt;
using Fdt.Dtm.Functions;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2.Project.Actions
{
   /// <summary>
   ///    Contains a FDT 2.x <see cref="ICommandFunction"/>-Implementation that supports asynchronous execution.
   /// </summary>
   internal partial class ExecuteFunctionJobFdt2 : IDisposable
   {
      #region Fields

      private ICommandFunction                     _command;
      private int                                  _functionID;
      private ManualResetEvent                     _notificationEvent;
      private IAsyncResult                         _asyncResult;
      private Exception                            _caughtException;

      //Lock object (used for thread syncronisation)
      private object                               _lock;

      private IDtmContainerFdt2                    _DtmContainer;

      #endregion Fields

      #region Construction / initialization
      //********************************************************************
      //********************************************************************

      /// <summary>
      ///    Initializes a new instance of the <see cref="ExecuteFunctionJobFdt2" /> class.
      ///    Implementation for a FDT 2.x Command Function with support for synchronisation primitives.
      /// </summary>
      /// <param name="command">
      ///    Reference to the <see cref="ICommandFunction" />-implementation which will be executed asynchronously.
      /// </param>
      /// <param name="functionID"> Reference to the function identifier which is used to execute the specific function. </param>
      /// <param name="args"> Function arguments which will be processed by the specific function. </param>
      /// <param name="DtmContainer"> Reference to the DTM-Container which hosts the DTM-instance. </param>
      public ExecuteFunctionJobFdt2(ICommandFunction command, int functionID, FdtList<FunctionArgument> args, IDtmContainerFdt2 DtmContainer)
      {
         _lock = new object();

         if (command == null) throw new ArgumentNullException($"{nameof(command)}");
         _command    = command;
         _functionID = functionID;
         _args       = args;
         _DtmContainer = DtmContainer;
      }

      //********************************************************************
      //********************************************************************
      #endregion Construction / initialization

      #region Public methods
      //********************************************************************
      //********************************************************************

      /// <summary>
      ///    Begins an asynchronous operation to execute FDT2.x <see cref="ICommandFunction" /> implementation.
      /// </summary>
      /// <param name="completionCallback"> Reference to the delegate method which should be called when the asynchronous operation is completed. </param>
      public void BeginExecute(FunctionFinishedHandler completionCallback)
      {
         // init notification object
         _notificationEvent = new ManualResetEvent(false);

         // Store call back target
         _asyncCallback = completionCallback;

         // Start FDT execute action
         // Mark the DTM-Container as busy
         _DtmContainer.OnDtmProgressOperationStarted();

         lock (_lock)
         {
            // The lock is held while the call is started so that Cancel cannot read _asyncResult
            // before it is assigned; if the command completes synchronously the completion lambda
            // runs on this thread.
            _asyncResult = _command.BeginExecute(_functionID, _args, (progressInfo, state) =>
            {
               ((DTMProxyEvents)_DtmContainer.Events).OnDtmProgress(this, _DtmContainer.DtmId, progressInfo.PercentComplete, progressInfo.Message, true);
            }, res =>
            {
               // Stays false whenever EndExecute throws, so the callback reports failure with
               // whatever _functionResult held before.
               var  bSucceeded = false;

               // The finally block always reports 100 percent and marks the container idle, even
               // when EndExecute throws.
               try
               {
                  // call EndExecute to get the execution result
                  _functionResult = _command.EndExecute(res);
                  bSucceeded     = true;
               }
               catch(Exception e)
               {
                  // keep the caught exception...
                  _caughtException = e;
               }
               finally
               {
                  ((DTMProxyEvents)_DtmContainer.Events).OnDtmProgress(this, _DtmContainer.DtmId, 100, string.Empty, false);
                  // Mark the DTM-Container as idle again
                  _DtmContainer.OnDtmProgressOperationStopped();
               }

               // signal notification object
               _notificationEvent.Set();

               // finally call user specified function result handler
               if (_asyncCallback != null) {
                  // The event is set before this call, so a thread waiting in EndExecute may
                  // resume while the callback is still running.
                  _asyncCallback(_functionID, bSucceeded, _functionResult);
                  // Cleared after the call so the callback fires at most once per BeginExecute.
                  _asyncCallback = null;
               }

               // cleanup
               Cleanup();
            }, null);
         } // lock
      }

      /// <summary>
      ///    Ends the execute operation of a FDT 2.x <see cref="ICommandFunction" />-implementation.
      /// </summary>
      /// <returns> A <see cref="FunctionResult"/> instance which contains the return values of the <see cref="ICommandFunction"/> execute method. </returns>
      public FunctionResult EndExecute()
      {
         // Wait until the pending function has finished...
         _notificationEvent.WaitOne();

         // Evaluate whether an exception has been occurred during tha asynchronous operation
         if (_caughtException != null)
         {
            // Re-throw the exception...
            throw _caughtException;
         }

         // return the function result
         return _functionResult;
      }

      /// <summary>
      ///    Cancels a pending asynchronous operation.
      /// </summary>
      public void Cancel()
      {
         // cancel the pending function execution
         lock (_lock)
         {
            // Cancel goes through the same lock as BeginExecute, so it waits until the command's
            // BeginExecute call has returned and _asyncResult is set.
            _command?.CancelExecute(_asyncResult);
         }
      }

      //********************************************************************
      //********************************************************************
      #endregion Public methods

      #region Private methods
      //********************************************************************
      //********************************************************************

      //****************************************************************************************
      private void Cleanup()
      {
         // Clear used members
         _command   = null;
         // Cleanup runs last inside the completion lambda; after it, Cancel does nothing.
         _asyncCallback = null;
      }

      #region IDispose Member

      /// <summary>
      /// Only the notification event is released; a later EndExecute on a closed event throws
      /// ObjectDisposedException.
      /// </summary>
      public void Dispose()
      {
         // Null when BeginExecute was never called.
         if (_notificationEvent != null)
            _notificationEvent.Close();
      }

      #endregion IDispose Member

      #endregion Private methods
   } // class ExecuteFunctionJobFdt2
} // MelmeNix.DtmRuntime.Fdt2.Project.Actions
