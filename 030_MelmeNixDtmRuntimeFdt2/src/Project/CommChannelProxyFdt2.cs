/*
 * Wraps one FDT 2.x communication channel, fetched from the DTM container, as a runtime proxy that
 * exposes the channel's id, label, supported protocols and a scan operation. Scan checks its
 * input, takes the container online in exclusive mode, marks it busy and starts an asynchronous
 * scan. The handlers travel in a CommChannelScanAsyncState to the progress and completion
 * callbacks. The fields m_bScanning, m_bScanCanceledPending and m_ScanResult let CancelScan reach
 * a scan both before and after the channel hands back a scan handle.
 */
using System;
using System.Diagnostics;
using System.Globalization;
using Fdt;
using Fdt.Communication;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;

namespace MelmeNix.DtmRuntime.Fdt2.Project
{
   internal class CommChannelProxyFdt2 : BaseAspectsFdt2, IDisposable, ICommChannelProxy, IFDT2CommChannelProxy
   {
      #region Fields

      private readonly IDtmContainerFdt2 _DtmContainer;
      private readonly ICommunicationChannel _DtmCommChannel;
      private readonly CommChannelInfo _commChannelInfo;
      private readonly CommChannelProxyEvents _commChannelProxyEvents;
      /// <summary>
      /// Handle of a scan still running when BeginScanRequest returned. It stays null if no scan is
      /// pending or the scan completed synchronously, and ScanCompletedCallback clears it.
      /// </summary>
      private IAsyncResult m_ScanResult;
      /// <summary>
      /// True only from just before GoOnline until Scan's finally, so CancelScan can accept a
      /// cancel before any scan handle exists.
      /// </summary>
      private bool m_bScanning;
      /// <summary>
      /// Set by CancelScan in that window; Scan reads it after GoOnline and then skips starting the
      /// scan without raising an error.
      /// </summary>
      private bool m_bScanCanceledPending;
      #endregion Fields

      #region Construction / initialization

      public CommChannelProxyFdt2(IDtmContainerFdt2 DtmContainer, CommChannelInfo commChannelInfo)
         : base(DtmContainer)
      {
         if (DtmContainer == null)
            throw new ArgumentNullException(nameof(DtmContainer));
         if (commChannelInfo == null)
            throw new ArgumentNullException(nameof(commChannelInfo));

         _commChannelProxyEvents = new CommChannelProxyEvents();
         _DtmContainer = DtmContainer;
         _commChannelInfo = commChannelInfo;
         // The channel is looked up once by the info's Id, and every later call goes to this
         // instance.
         _DtmCommChannel = _DtmContainer.GetCommunicationChannel(_commChannelInfo.Id);
      }

      #endregion Construction / initialization


      #region ICommChannelProxy Member

      string ICommChannelProxy.ChannelID => _commChannelInfo.Id;


      string ICommChannelProxy.ChannelLabel => _commChannelInfo.Label;


      ICommChannelProxyEvents ICommChannelProxy.Events => _commChannelProxyEvents;

      System.Collections.Generic.IReadOnlyCollection<Runtime.BusProtocol> ICommChannelProxy.SupportedProtocols
      {
         get
         {
            var message = string.Format(CultureInfo.InvariantCulture,
                                        DtmRuntimeFdt2Resources.ICommunicationChannelSupportedProtocolsCall,
                                        _commChannelInfo.Id);
            _DtmContainer.LogDtmEvent(LogEventTypeEnum.Trace, message);
            // Each read writes a trace entry, then converts the FDT protocol list into the
            // runtime's BusProtocol collection.
            return Runtime.Utilities.Fdt2.Fdt2DatatypeHelper.ToBusProtocolCollection(_DtmCommChannel.SupportedProtocols);
         }
      }

      /// <summary>
      /// resultHandler may be null because only intermediate results use it. exceptionHandler is
      /// required because the completion callback always calls it, with either the final result or
      /// the error.
      /// </summary>
      public void Scan(ScanRequest req, DTMScanResultHandler resultHandler, DTMScanResultHandler exceptionHandler)
      {
         // Check the given arguments
         if (req == null)
            throw new DTMScanRequestException(this, _DtmContainer.DtmId, DtmRuntimeFdt2Resources.CommChannelProxy023);
         if (exceptionHandler == null)
            throw new DTMScanRequestException(this, _DtmContainer.DtmId, DtmRuntimeFdt2Resources.CommChannelProxy024);

         // do we support this method?
         if (_DtmCommChannel.Scanning == null)
            throw new DTMFunctionNotSupportedException(this, _DtmContainer.DtmId, DtmRuntimeFdt2Resources.CommChannelProxy027);

         // A busy container is refused before any state changes, so the online and busy steps
         // below only run for a free container.
         if (_DtmContainer.IsBusy)
            throw new DTMScanRequestException(this, _DtmContainer.DtmId, DtmRuntimeFdt2Resources.CommChannelProxy022);
         // Any failure here is wrapped into a RuntimeFrameException whose message names the
         // channel id, whether it comes from GoOnline or from starting the scan.
         try
         {

            // Store the cancelation state
            m_bScanCanceledPending = false;

            // Go online (which will load the complete datastorage context and create online EDD instances)
            m_bScanning = true;
            // GoOnline may take a while; a CancelScan arriving meanwhile only sets the pending
            // flag, which is checked right after.
            _DtmContainer.GoOnline(Fdt.Dtm.ConnectMode.ExclusiveConnect, string.Empty);

            // Evaluate whether a cancel request for the scan operation has been received...
            if (m_bScanCanceledPending == false)
            {
               var asyncState = new CommChannelScanAsyncState(resultHandler, exceptionHandler);

               // Busy is set before the scan starts, since completion may run before
               // BeginScanRequest returns; a failed start leaves the container not busy.
               _DtmContainer.SetDtmBusyState(true);
               IAsyncResult scanResult;
               try
               {
                  //The scanning has to be done asynchronously.
                  scanResult = _DtmCommChannel.Scanning.BeginScanRequest(req,
                     ScanProgressCallback,
                     ScanCompletedCallback,
                     asyncState);
               }
               catch
               {
                  // A failed start means no completion callback will clear the busy state, so it
                  // is reset here before rethrowing to the outer wrapper.
                  _DtmContainer.SetDtmBusyState(false);
                  throw;
               }
               // A scan that has already completed keeps no handle.
               if (!scanResult.IsCompleted)
                  m_ScanResult = scanResult;
            }
         }
         catch (Exception e)
         {
            // Extract the DTM's specific message...
            var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.CommChannelProxy013, _commChannelInfo.Id);
            // ...and throw a generic RuntimeFrame exception.
            throw RuntimeFrameException.GetCausalException(this, message, e);
         }
         finally
         {
            // After this, a cancel can only reach the scan through m_ScanResult.
            m_bScanning = false;
         }
      }

      /// <summary>
      /// Carries the caller's handlers through the FDT async-state argument, so the shared callback
      /// methods know which handlers belong to each scan.
      /// </summary>
      private sealed class CommChannelScanAsyncState
      {
         public CommChannelScanAsyncState(DTMScanResultHandler resultHandler, DTMScanResultHandler exceptionHandler)
         {
            this.resultHandler = resultHandler;
            this.exceptionHandler = exceptionHandler;
         }

         public DTMScanResultHandler resultHandler { get; private set; }
         public DTMScanResultHandler exceptionHandler { get; private set; }
      }

      public void Scan(ScanRequestBasic req, DTMScanResultHandler resultHandler, DTMScanResultHandler exceptionHandler)
      {
         // The basic request is mapped to an FDT ScanRequest and then follows the same path,
         // checks included.
         Scan(InternalFactoryFdt2.Map(req), resultHandler, exceptionHandler);
      }

      /// <summary>
      /// Three cases: the handle is set, so the cancel goes to the channel; there is no handle but
      /// Scan is still going online, so the cancel is recorded as pending; neither holds, so
      /// InvalidOperationException is thrown.
      /// </summary>
      bool ICommChannelProxy.CancelScan()
      {
         if (m_ScanResult == null)
         {
            if (m_bScanning)
            {
               m_bScanCanceledPending = true;
               return true;
            }
            else
            {
               throw new InvalidOperationException(DtmRuntimeFdt2Resources.InvalidOperationExceptionScanningIsNotActive);
            }
         }

         try
         {
            _DtmCommChannel.Scanning.CancelScanRequest(m_ScanResult);
            return true;
         }
         catch (Exception e)
         {
            var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.CommChannelProxy021, _commChannelInfo.Id);
            // A channel failure while cancelling is wrapped the same way as in Scan, naming the
            // channel id.
            throw RuntimeFrameException.GetCausalException(this, message, e);
         }
      }

      /// <summary>
      /// The proxy owns nothing to release; the channel belongs to the container.
      /// </summary>
      void IDisposable.Dispose()
      {
      }

      #endregion ICommChannelProxy Member

      #region IFDT2CommChannelProxy member

      ICommunicationChannel IFDT2CommChannelProxy.FDTChannel => _DtmCommChannel;


      #endregion IFDT2CommChannelProxy member

      #region Internal interface

      internal CommChannelProxyFdt2 Clone()
      {
         // The copy looks up the channel again and starts with no scan state and its own events
         // object.
         return new CommChannelProxyFdt2(_DtmContainer, _commChannelInfo);
      }

      #endregion Internal interface

      #region Private methods

      //****************************************************************************************
      private void ScanProgressCallback(ProgressInfo<FdtList<Fdt.Dtm.DeviceScanInfo>> progressInfo, object state)
      {
         // state must be the CommChannelScanAsyncState passed to BeginScanRequest; anything else
         // is rejected.
         var scanAsyncState = state as CommChannelScanAsyncState;
         if (scanAsyncState == null)
         {
            throw new ArgumentException("AsyncState is null!", nameof(state));
         }

         // Raise the progess event...
         _DtmContainer.RaiseDtmProgressEvent(progressInfo.PercentComplete, progressInfo.Message, true);

         // ...and an intermediate scan results event.
         if (scanAsyncState.resultHandler != null)
         {
            // Each progress report with a result handler yields one Intermediate result built from
            // the channel's partial device list.
            var result = new ScanResultFdt2(progressInfo.IntermediateResult, ScanResultStates.Intermediate);
            scanAsyncState.resultHandler(this, _DtmContainer.DtmId, result);
         }
      }

      //****************************************************************************************
      private void ScanCompletedCallback(IAsyncResult ar)
      {
         var scanAsyncState = ar.AsyncState as CommChannelScanAsyncState;
         if (scanAsyncState == null)
         {
            throw new ArgumentException("AsyncState is null!", nameof(ar));
         }

         // The progress display is closed at 100 percent before EndScanRequest, so it closes even
         // if ending the scan fails.
         ScanResultFdt2 result = null;

         //hide the working form and show outcome
         _DtmContainer.RaiseDtmProgressEvent(100, string.Empty, false);

         // An EndScanRequest failure becomes an error result instead of an exception, and both
         // outcomes reach exceptionHandler in the finally.
         try
         {
            //EndScan will return the FdtList with the DeviceScanInfo objects
            result = new ScanResultFdt2(_DtmCommChannel.Scanning.EndScanRequest(ar), ScanResultStates.Completed);
         }
         catch (Exception e)
         {
            //an exception was thrown during the scanning progress!
            result = new ScanResultFdt2(e);
         }
         finally
         {
            //fire scanning finished event
            scanAsyncState.exceptionHandler(this, _DtmContainer.DtmId, result);
            // The handle and busy state are reset in the finally, so they reset even if the
            // handler throws.
            m_ScanResult = null;
            _DtmContainer.SetDtmBusyState(false);
         }
      }

      #endregion Private methods

   }// CommChannelProxyFdt2
} // MelmeNix.DtmRuntime.Fdt2.Project
