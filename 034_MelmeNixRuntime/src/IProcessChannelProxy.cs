using System;
using System.Collections.Generic;

using Ralronex.Fdt100;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Proxy interface to control (up to) FDT1.2 active process channel objects.
    /// </summary>
    public interface IProcessChannelProxy : IDisposable
    {
        #region Properties

        /// <summary>
        /// Process channel's identifier
        /// </summary>
        string ChannelID
        {
            get;
        }

        /// <summary>
        /// Path to communication channel
        /// </summary>
        string ChannelPath
        {
            get;
        }

        /// <summary>
        /// Interface of the FDT process channel object.
        /// </summary>
        IFdtChannel FDTChannel
        {
            get;
        }

        /// <summary>
        /// Returns in reading order all protocols supported by the process channel. In case the process channel does not
        /// return a specific order, the function ensures that e.g. BusProtocol.FDT10 will automatically be proceeded
        /// before any of the BusProtocol.FDT120 ones. 
        /// </summary>
        IReadOnlyCollection<BusProtocol> SupportedProtocols
        {
            get;
        }
        #endregion

        #region Methods

        string GetFDTXmlParameters(string protocolId);

        void SetFDTXMLParameters(string protocolId, string xmlValue);

        #endregion
    }
}
