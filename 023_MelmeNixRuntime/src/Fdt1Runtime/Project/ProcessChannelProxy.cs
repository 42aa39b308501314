/*
 * Adapts the shared FDT 1.x channel proxy base to the process channel interface by forwarding id,
 * path and parameter calls to base members. FDTChannel throws DTMFunctionNotSupportedException
 * when the base holds no channel object. SupportedProtocols always throws NotSupportedException,
 * and Dispose releases the base state through DisposeInternal.
 */
using System;
using System.Globalization;
using MelmeNix.Runtime.ComponentImplementation.Project;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.Fdt1Runtime.Project
{
    internal class ProcessChannelProxy : Fdt1ChannelProxyBase, IProcessChannelProxy
    {
        public ProcessChannelProxy( Fdt1DtmContainer container, Ralronex.Fdt100.IFdtChannel dtmChannel, string channelId, string channelInformation,
                                    BaseAspects baseAspects )
            : base( container, dtmChannel, channelId, channelInformation, baseAspects )
        {
        }

        #region IProcessChannelProxy Members

        public string ChannelID
        {
            get
            {
                return ChannelId;
            }
        }

        string IProcessChannelProxy.ChannelPath
        {
            get
            {
                return ChannelPath;
            }
        }

        Ralronex.Fdt100.IFdtChannel IProcessChannelProxy.FDTChannel
        {
            get
            {
                var channel = FdtChannel;

                if ( channel != null )
                {
                    return channel;
                }

                string message = String.Format( CultureInfo.InvariantCulture, FrameProjectResources.ProcessChannelProxy004, ChannelId );
                // A missing channel object is reported as an unsupported DTM function, naming the
                // channel and the container's DTM id.
                throw new DTMFunctionNotSupportedException( this, Fdt1DtmContainer.DtmId, message );
            }
        }

        Fdt.BusCategory[] IProcessChannelProxy.SupportedProtocols
        {
            get
            {
                throw new NotSupportedException();
            }
        }

        /// <summary>
        /// protocolId is passed through unchanged; the base chooses which parameters to read or
        /// write.
        /// </summary>
        string IProcessChannelProxy.GetFDTXmlParameters( string protocolId )
        {
            return GetChannelParameters( protocolId );
        }

        void IProcessChannelProxy.SetFDTXMLParameters( string protocolId, string xmlValue )
        {
            SetChannelParameters( protocolId, xmlValue );
        }
        #endregion

        #region IDispose

        /// <summary>
        /// DisposeInternal releases the base channel state; SuppressFinalize then skips
        /// finalization for this instance.
        /// </summary>
        public void Dispose()
        {
            DisposeInternal();
            GC.SuppressFinalize( this );
        }

        #endregion
    }
}
