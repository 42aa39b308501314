using System;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Collections;
using MelmeNix.Runtime.Xml;

namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    /// <summary>
    /// Module view of an FDT 1.x DTM proxy, exposing its parameters and channels through
    /// IModuleProxy.
    /// </summary>
    internal class DtmModuleProxyFdt1 : DtmProxyFdt1, IModuleProxy
    {
        public DtmModuleProxyFdt1(IBaseAspects aspects)
            : base(aspects)
        {
        }

        /// <summary>
        /// Exposes the xml configuration as a <see cref="DTMParameterXml"/> class instance.
        /// </summary>
        DTMParameterXml IModuleProxy.DTMParameters
        {
            get { return this.DTMParameters; }
            set { this.DTMParameters = value; }
        }

        /// <summary>
        /// .NET 2.0 - Conform DTMID
        /// </summary>
        string IModuleProxy.ModuleID
        {
            get { return this.DTMID; }
        }

        /// <summary>
        /// .NET 2.0 - Conform HasCommChannels
        /// </summary>
        bool IModuleProxy.HasCommChannels
        {
            get { return this.HasCommChannels; }
        }

        /// <summary>
        /// .NET 2.0 - Conform CommChannels
        /// </summary>
        ICommChannelProxyList IModuleProxy.CommChannels
        {
            get { return this.CommChannels; }
        }

        /// <summary>
        /// .NET 2.0 - Conform HasProcessChannels
        /// </summary>
        bool IModuleProxy.HasProcessChannels
        {
            get { return this.HasProcessChannels; }
        }

        /// <summary>
        /// .NET 2.0 - Conform ProcessChannels
        /// </summary>
        IProcessChannelProxyList IModuleProxy.ProcessChannels
        {
            get { return this.ProcessChannels; }
        }

        IDtmFunctionXml IModuleProxy.DTMFunctions
        {
            get { return this.DtmFunctionXml; }
        }

        /// <summary>
        /// <see cref="IDisposable.Dispose"/> was left with an empty default behavior in this class.
        /// </summary>
        public override void Dispose()
        {
        }


        /// <summary>
        /// Calls the disposing overload directly, bypassing the empty public Dispose.
        /// </summary>
        internal virtual void InternalDispose()
        {
            Dispose(true);
        }
    }
}
