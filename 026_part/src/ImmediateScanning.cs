using System;
using System.Threading;
using Fdt;
using Fdt.Communication;
using Fdt.Dtm;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities;
using MelmeNix.DtmRuntime;

	#region SCANNING OBJECT

	/// <summary>
	/// Scanning is not supported. The result completes on a pool thread with no data, and
	/// EndScanRequest returns null rather than an empty list.
	/// </summary>
	internal sealed class ImmediateScanning : IScanning
	{
		#region IScanning Members

		/// <summary>
		/// Initializes an asynchronous scanning operation.
		/// </summary>
		/// <param name="request">A pointer to the ScanRequest object.</param>
		/// <param name="progressFunc">The function to be called to update the progress indicator.</param>
		/// <param name="callback">The callback.</param>
		/// <param name="asyncState" />
		/// <returns></returns>
		public IAsyncResult BeginScanRequest(ScanRequest request, ProgressCallback<FdtList<DeviceScanInfo>> progressFunc,
			AsyncCallback callback, object asyncState)
		{
			AsyncResult asyncResult = new AsyncResult(callback, asyncState);
			// Completed asynchronously, so the callback never runs on the caller's thread during
			// BeginScanRequest.
			ThreadPool.QueueUserWorkItem(
				state => { asyncResult.SetComplete(); });
			return asyncResult; //Not supported this release
		}


		/// <summary>
		/// Cancels the asynchronous call for scanning. The EndScanRequest method shall be called to end the method.
		/// </summary>
		/// <param name="asyncResult">The async result.</param>
		public void CancelScanRequest(IAsyncResult asyncResult)
		{
			// Cancel does nothing; the scan result already completes on its own.
			return; //Not supported this release
		}


		/// <summary>
		/// Completes a pending scanning operation.
		/// </summary>
		/// <param name="asyncResult">A pointer to an IAsyncResult object.</param>
		/// <returns></returns>
		/// <exception cref="ArgumentException">Is thrown when <paramref name="asyncResult" /> was not returned by BeginScanRequest.</exception>
		public FdtList<DeviceScanInfo> EndScanRequest(IAsyncResult asyncResult)
		{
			// Any AsyncResult is accepted, not only ones from this class.
			if (!(asyncResult is AsyncResult))
			{
				throw new ArgumentException(ResourceStrings.GetResourceString(1819201439), "asyncResult");
			}
			AsyncResult async = asyncResult as AsyncResult;
			async.AsyncWaitHandle.WaitOne();

			//Not supported this release
			return null;
		}

		#endregion
	}

	#endregion
