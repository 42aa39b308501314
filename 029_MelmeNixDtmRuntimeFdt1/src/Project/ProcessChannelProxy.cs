using System;
using System.Collections.Generic;
using System.Globalization;

using MelmeNix.Runtime.Exceptions;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using Ralronex.Fdt100;
using FDTv2_0;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    internal class ProcessChannelProxy : ChannelProxyBaseFdt1, IDisposable, IProcessChannelProxy
    {
        public ProcessChannelProxy(DtmContainerFdt1 dtmContainerFdt1, IFdtChannel fdtChannel, string channelId, string channelPath, IBaseAspects aspects)
            : base(dtmContainerFdt1, fdtChannel, channelId, channelPath, aspects)
        {
        }

        #region IProcessChannelProxy Members

        /// <summary>
        /// Maps the <see cref="ChannelBase.ChannelId"/> property.
        /// </summary>
        public string ChannelID
        {
            get
            {
                return this.ChannelId;
            }
        }

        string IProcessChannelProxy.ChannelPath
        {
            get
            {
                return this.ChannelPath;
            }
        }

        /// <summary>
        /// This internal interface is used for reading/writing device parameters.
        /// Need not to be implemented when your dtm is the source of device parameters and never updated by the seriespecific dtm.
        /// need to the implemented when your dtm is the master root tool. Its the entry point for all generic interactions.
        /// </summary>
        IFdtChannel IProcessChannelProxy.FDTChannel
        {
            get
            {
                IFdtChannel fdtChannel = this.FdtChannel;

                if (fdtChannel != null)
                {
                    return fdtChannel;
                }

                string message = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.ProcessChannelProxy004, this.ChannelId);
                // A channel without an FDT channel object reports the feature as unsupported
                // instead of returning null.
                throw new DTMFunctionNotSupportedException(this, this.DtmContainerFdt1.DtmId, message);

            }
        }

        /// <summary>
        /// Set of communication protocols supported by the DTM itself.
        /// </summary>
        IReadOnlyCollection<BusProtocol> IProcessChannelProxy.SupportedProtocols
        {
            get
            {
                return this.GetSupportedProtocols();
            }
        }

        string IProcessChannelProxy.GetFDTXmlParameters(string xpath)
        {
            return this.GetChannelParameters(xpath);
        }

        void IProcessChannelProxy.SetFDTXMLParameters(string xpath, string parameters)
        {
            this.SetChannelParameters(xpath, parameters);
        }

        #endregion

        #region IDisposable Members

        public void Dispose()
        {
            this.DisposeInternal();
            // Suppressing finalization is safe here only because the internal dispose has already
            // run.
            GC.SuppressFinalize(this);
        }        

        #endregion
    }
}
