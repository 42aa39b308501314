/*
 * Wraps an older-generation communication channel container so callers can reach it through the
 * proxy interface. Communication and subscription share one communicator, which is created lazily
 * on first access through either property. Scanning returns a new ImmediateScanning object on
 * every access, and supported protocols are converted from the container as fieldbus categories.
 * Disposing releases the container and clears the field.
 */
using System;
using ErrorHandling = MelmeNix.DtmInterop.Utilities.ErrorHandling;

using Fdt;
using Fdt.Communication;
using Fdt.Frame;
using MelmeNix.Common;
using MelmeNix.DtmInterop;
using MelmeNix.DtmInterop.Utilities;
using MelmeNix.Runtime;
using Fdt.Diagnostic;
using Fdt.Transformers;
using Fdt.Datatypes;
using Fdt.Dtm;
using Fdt.Exceptions;
using MelmeNix.DtmRuntime;
using MelmeNix.Runtime.Utilities.Fdt2;
using MelmeNix.Runtime.Utilities;

/// <summary>
/// Exposes a communication channel container through the communication channel proxy interface.
/// </summary>
internal sealed class CommChannelProxy : EventLogBase, ICommunicationChannelProxy, IDisposable
{
    private readonly Lazy<FdtCommunicator> fdt2Communication;

    /// <summary>
    /// Initializes a new instance of the <see cref="CommChannelProxy"/> class.
    /// </summary>
    /// <param name="aspects">The isolation aspect provider.</param>
    /// <param name="commChannelContainer">The internal instance of the communication channel.</param>
    public CommChannelProxy(IBaseAspects aspects, ICommChannelContainerFdt1 commChannelContainer)
        : base(aspects)
    {
        this.commChannelContainer = commChannelContainer ?? throw new ArgumentNullException(nameof(commChannelContainer));

        // Deferred so the communicator is built only when first needed; it receives the container
        // held at that moment.
        this.fdt2Communication = new Lazy<FdtCommunicator>(this.CreateFdt2Communication);
    }

    #region ICommunicationChannelProxy Members

    ICommunication ICommunicationChannelProxy.Communication
    {
        get { return this.fdt2Communication.Value; }
    }

    ISubscription ICommunicationChannelProxy.Subscription
    {
        get { return this.fdt2Communication.Value; }
    }

    IScanning ICommunicationChannelProxy.Scanning
    {
        get { return this.CreateScanning(); }
    }

    FdtList<BusCategory> ICommunicationChannelProxy.SupportedProtocols
    {
        get { return this.GetSupportedProtocols(); }
    }

    #endregion

    #region IDisposable Members

    public void Dispose()
    {
        // The null check makes repeated Dispose calls do nothing after the first.
        if (this.commChannelContainer != null)
        {
            this.commChannelContainer.Dispose();
            this.commChannelContainer = null;
        }
    }

    #endregion

    private FdtCommunicator CreateFdt2Communication()
    {
        return new FdtCommunicator(this, this.commChannelContainer);
    }

    private IScanning CreateScanning()
    {
        return new ImmediateScanning();
    }

    private ICommChannelContainerFdt1 commChannelContainer;

    private FdtList<BusCategory> GetSupportedProtocols()
    {
        // Every container protocol is reported with the Fieldbus category type.
        return this.commChannelContainer.SupportedProtocols.ToBusCategoryList(BusCategory.CategoryType.Fieldbus);
    }
}
