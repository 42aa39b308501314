using System;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Runtime.CompilerServices;
using System.Threading;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Fdt1Runtime.Project;
using MelmeNix.Runtime.Resources;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.Runtime.Fdt1Runtime.Fdt1DtmFunctions
{
  using global::Fdt.FrameComponent.Utilities;
  using MelmeNix.Runtime.ComponentImplementation.Utilities;

  /// <summary>
  /// Base class of a DTM container for an application
  /// </summary>
  internal abstract class DtmGuiContainerBase : BaseAspects, IDisposable
  {
    private readonly TypeInfoProvider _dtmDeviceTypeInfo;

    private readonly ReferenceHolder _containerHolder;

    /// <summary>
    /// Close timeout in milliseconds, polled in 100 ms steps.
    /// </summary>
    private readonly int _dtmCloseGuiRequestTimeout;

    private DynamicWaitEvent _shutdownRequestEvent;
    private int _progressEventCount;


    protected DtmGuiContainerBase(DtmFunctions dtmContainerCallback, Ralronex.Fdt100.IDtm dtmObject, TypeInfoProvider dtmDeviceTypeInfo, int timeout)
      : base(dtmContainerCallback)
    {
      IsDisposed = false;

      DtmContainer = dtmContainerCallback;
      DtmObject = dtmObject;
      _dtmDeviceTypeInfo = dtmDeviceTypeInfo;
      _dtmCloseGuiRequestTimeout = timeout;
      DtmId = DtmContainer.DtmId;

      // Registers this container with the DTM's client references until Dispose releases it.
      _containerHolder = new ReferenceHolder(DtmContainer.ClientReferences, this, "DTM GUI Container");
    }

    [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "A finalizer should not throw any exceptions.")]
    ~DtmGuiContainerBase()
    {
      try
      {
        Dispose(false);
      }
      catch (Exception)
      {
        // Exceptions must not leave a finalizer!
      }
    }

    /// <summary>
    /// Gets a value indicating whether this instance is disposed.
    /// </summary>
    /// <value>
    /// <c>true</c> if this instance is disposed; otherwise, <c>false</c>.
    /// </value>
    public bool IsDisposed { get; private set; }

    /// <summary>
    /// Gets the invocation identifier.
    /// </summary>
    /// <value>
    /// The invocation identifier.
    /// </value>
    public string InvokeId { get; protected set; }

    /// <summary>
    /// Gets the DTM object.
    /// </summary>
    /// <value>
    /// The DTM object.
    /// </value>
    protected Ralronex.Fdt100.IDtm DtmObject { get; private set; }

    /// <summary>
    /// Gets the type of the DTM container.
    /// </summary>
    /// <value>
    /// The type of the DTM container.
    /// </value>
    protected DtmFunctions DtmContainer { get; private set; }

    /// <summary>
    /// Gets the DTM identifier.
    /// </summary>
    /// <value>
    /// The DTM identifier.
    /// </value>
    protected string DtmId { get; private set; }


    /// <summary>
    /// Releases all resources.
    /// </summary>
    public void Dispose()
    {
      Dispose(true);
      GC.SuppressFinalize(this);
    }

    /// <summary>
    /// Requests the focus for the user interface.
    /// </summary>
    public abstract void RequestFocus();

    /// <summary>
    /// Prepares the object to wait for a shut-down request.
    /// </summary>
    public void MakeWaitHandle()
    {
      _shutdownRequestEvent = DtmContainer.CreateWaitEvent();
    }

    /// <summary>
    /// Waits for the GUI to close down.
    /// </summary>
    /// <param name="forced">if set to <c>true</c> no exception will be thrown in case of fatal errors.</param>
    /// <exception cref="RuntimeFrameException">The close request of the DTM is rejected of the DTM does not close the user interface.</exception>
    public void WaitForEnd(bool forced)
    {
      // Keeps a reference that Dispose cannot clear during the wait loop.
      var dtmContainer = DtmContainer; // Local variable to avoid race condition when another thread nulls the datum
      
      Interlocked.Exchange(ref _progressEventCount, 0);
      // Example: a 5000 ms timeout gives 50 polls; any value below 100 gives 0, yet the loop still
      // waits once for 100 ms.
      int pollCount = _dtmCloseGuiRequestTimeout / 100;
      int count = pollCount;

      do
      {
        // Check for a close notification every 100 milliseconds.
        if (_shutdownRequestEvent.Wait(100))
        {
          // The event is cleared so a later close must create a new wait handle.
          _shutdownRequestEvent = null;
          return;
        }

        // Decrement count only if no modal dialog of the FDT container is currently open.
        bool hasOpenUserDialog = dtmContainer != null && dtmContainer.HasOpenUserDialog;
        // While a container dialog is open the countdown pauses, so the wait can last
        // indefinitely.
        if (!hasOpenUserDialog)
        {
          count--;
        }

        // Increase wait count if progress was received by the DTM.
        if (Interlocked.Exchange(ref _progressEventCount, 0) > 0)
        {
          // Progress from the DTM restarts the full timeout, so a DTM that keeps reporting
          // progress is never timed out.
          count = pollCount;
        }
        // Messages are pumped so COM callbacks such as the close notification can reach this
        // thread.
        Utility.HandleWindowsMessages();
      }
      while (count > 0);

      if (!forced)
      {
        throw new RuntimeFrameException(this, DTMContainerResources.DTMActiveXContainer017);
      }

      LogEvent(LogEventTypeEnum.warning, DTMContainerResources.DTMActiveXContainer018);

      DtmContainer.RemoveUserInterfaceContainerFromList(this);
    }

    public void OnApplicationClosed()
    {
      // Copied to a local because WaitForEnd may clear the field at the same time.
      DynamicWaitEvent shutdownRequestEvent = _shutdownRequestEvent;
      if (shutdownRequestEvent != null)
      {
        shutdownRequestEvent.Set();
      }

      // Resources are released even when no close was being awaited.
      ReleaseResources();
    }

    internal void OnProgress()
    {
      // Interlocked keeps the count correct when progress comes from other threads while
      // WaitForEnd reads and resets it.
      Interlocked.Increment(ref _progressEventCount);
    }

    /// <summary>
    /// Releases unmanaged and - optionally - managed resources
    /// </summary>
    /// <param name="dispose">
    /// <c>true</c> to release both managed and unmanaged resources; <c>false</c> to release only unmanaged resources.
    /// </param>
    protected virtual void Dispose(bool dispose)
    {
      DtmObject = null;
      DtmContainer = null;

      // Runs from the finalizer as well, when dispose is false.
      _containerHolder.Dispose();

      IsDisposed = true;
    }

    protected abstract void ReleaseResources();

    /// <summary>
    /// Logs the specified event.
    /// </summary>
    /// <param name="eventType">Type of the event.</param>
    /// <param name="message">The message.</param>
    /// <param name="parameters">The parameters.</param>
    protected override void LogEvent(LogEventTypeEnum eventType, string message, params object[] parameters)
    {
      if (_dtmDeviceTypeInfo != null)
      {
        string dtmDeviceName = _dtmDeviceTypeInfo.Name;

        // An empty device name falls back to the ProgID when the provider supplies one.
        if (string.IsNullOrEmpty(dtmDeviceName))
        {
          Fdt12xTypeInfoProvider fdt12xTypeInfoProvider = _dtmDeviceTypeInfo as Fdt12xTypeInfoProvider;

          if (fdt12xTypeInfoProvider != null)
          {
            dtmDeviceName = fdt12xTypeInfoProvider.DtmProgId;
          }
        }

        message = string.Format(
          CultureInfo.InvariantCulture,
          RuntimeFrameResources.LogDTMEventFormattedMessageTemplate,
          dtmDeviceName,
          message);
      }

      base.LogEvent(eventType, message, parameters);
    }
  }
}
