using Fdt.Runtime;
using System;
using System.Collections.Generic;

namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents Communication Channel DTM.
   /// </summary>

   public interface ICommChannelProxy : IDisposable
   {
      /// <summary>
      /// Identifier of the channel.
      /// </summary>
      string ChannelID { get; }

      /// <summary>
      /// Label of the channel.
      /// </summary>
      string ChannelLabel { get; }

      /// <summary>
      /// All channel events.
      /// </summary>
      ICommChannelProxyEvents Events { get; }

      /// <summary>
      /// This read-only property gets the list of supported protocols.
      /// </summary>
      /// <value>List of supported protocol IDs or empty list if the channel supports all supported protocols.</value>
      IReadOnlyCollection<BusProtocol> SupportedProtocols { get; }

      /// <summary>
      /// Scans the current topology.
      /// </summary>
      /// <param name="scanRequest">Basic scan request.</param>
      /// <param name="progressCallback">Callback for method when scan is in progress. If not specified then callback is not called.</param>
      /// <param name="finishedCallback">Callback for method when scan is completed. If not specified  then callback is not called..</param>
      /// <remarks>It is checked by Fdt before, that there is no running scan operations on the DTM.</remarks>
      void Scan(ScanRequestBasic scanRequest, DTMScanResultHandler progressCallback, DTMScanResultHandler finishedCallback);

      /// <summary>
      /// Method called when scan was started by Fdt to stop it .
      /// </summary>
      /// <returns><c>True</c> if successfully cancelled.</returns>
      bool CancelScan();
   }
}
