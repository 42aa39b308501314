using System;
using System.Collections.Generic;
using System.Runtime.Remoting;
using System.ServiceModel;
using System.Xml;
using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.Network;
using Fdt.FrameComponent.Utilities;
using Fdt.Transformers;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.ClientInterface;
using MelmeNix.Runtime.ClientInterface.DtasInterface;
using MelmeNix.Runtime.ClientInterface.FdtInterface;
using MelmeNix.Runtime.ComponentImplementation.Callbacks;
using MelmeNix.Runtime.ComponentImplementation.Project;
using MelmeNix.Runtime.ComponentImplementation.Project.DtmLifeTimeManagement;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.FdtFunctionality;
using MelmeNix.Runtime.FdtInterop;
using MelmeNix.Runtime.FdtInterop.Fdt12xInterop;
using MelmeNix.Runtime.FdtInterop.Fdt12xInterop.Implementation;
using MelmeNix.Runtime.FdtInterop.Fdt12xInterop.Implementation.ObjectLookup;
using MelmeNix.Runtime.StatusInformation;

namespace MelmeNix.Runtime
{
    #region Event related classes

    /// <summary>
    /// Event arguments for FindFdt12xDtm
    /// </summary>
    internal class FoundFdt12xDtmEventArgs : EventArgs
    {
        #region Properties

        /// <summary>
        /// Gets the Xml string of the projected tree.
        /// </summary>
        public string ProjectTreeXmlString { get; private set; }

        /// <summary>
        /// Gets the product ID.
        /// </summary>
        public Guid ProductId { get; private set; }

        /// <summary>
        /// Gets the vendor ID.
        /// </summary>
        public Guid VendorId { get; private set; }

        /// <summary>
        /// Gets info message of find operation.
        /// </summary>
        public List<string> InfoMessages { get; private set; }

        /// <summary>
        /// Gets the Dtm path loaded by the event.
        /// </summary>
        public string DtmPath { get; private set; }

        /// <summary>
        /// Gets the callback interface used by the event.
        /// </summary>
        public IContainerCallback CallbackInterface { get; private set; }

        /// <summary>
        /// Gets the dtm identification interface.
        /// </summary>
        /// <value>
        /// The dtm identification interface.
        /// </value>
        public IDtm DtmIdentInfo { get; private set; }

        #endregion

        #region Constructor

        /// <summary>
        /// Creates a new instance of the EventArgs class.
        /// </summary>
        /// <param name="projectTreeXmlString">The Xml string of the projected tree.</param>
        /// <param name="productId">The product ID.</param>
        /// <param name="vendorId">The vendor ID.</param>
        /// <param name="infoMessages">Info message of find operation.</param>
        /// <param name="dtmCallbackInterface">The  callback interface.</param>
        /// <param name="dtmIdentInfo">The dtm identification interface.</param>
        public FoundFdt12xDtmEventArgs(string projectTreeXmlString, Guid productId, Guid vendorId, List<string> infoMessages, IContainerCallback dtmCallbackInterface, IDtm dtmIdentInfo)
        {
            // The find result arguments; DtmPath is never set by this constructor and stays null.
            ProjectTreeXmlString = projectTreeXmlString;
            ProductId = productId;
            VendorId = vendorId;
            // The messages are copied, so later changes to the caller's list are not seen here,
            // and a null list throws.
            InfoMessages = new List<string>(infoMessages);
            CallbackInterface = dtmCallbackInterface;
            DtmIdentInfo = dtmIdentInfo;
        }

        #endregion
    }

    /// <summary>
    /// Event arguments for FoundFdt12xDtmLoaded
    /// </summary>
    internal class FoundFdt12xDtmLoadedEventArgs : EventArgs
    {
        #region Properties

        /// <summary>
        /// Gets the Xml string of the projected tree.
        /// </summary>
        public string ProjectTreeXmlString { get; private set; }

        /// <summary>
        /// Gets info message of find operation.
        /// </summary>
        public List<string> InfoMessages { get; private set; }

        /// <summary>
        /// Gets the Dtm path loaded by the event.
        /// </summary>
        public string DtmPath { get; private set; }

        /// <summary>
        /// Gets the callback interface used by the event.
        /// </summary>
        public IContainerCallback CallbackInterface { get; private set; }

        /// <summary>
        /// Gets the dtm identification interface.
        /// </summary>
        /// <value>
        /// The dtm identification interface.
        /// </value>
        public IDtm DtmIdentInfo { get; private set; }

        #endregion

        #region Constructor

        /// <summary>
        /// Creates a new instance of the EventArgs class.
        /// </summary>
        /// <param name="projectTreeXmlString">The Xml string of the projected tree.</param>
        /// <param name="infoMessages">Info message of find operation.</param>
        /// <param name="dtmCallbackInterface">The  callback interface.</param>
        /// <param name="dtmIdentInfo">The dtm identification interface.</param>
        public FoundFdt12xDtmLoadedEventArgs(string projectTreeXmlString, List<string> infoMessages, IContainerCallback dtmCallbackInterface, IDtm dtmIdentInfo)
        {
            ProjectTreeXmlString = projectTreeXmlString;
            // The messages are copied, so a null infoMessages throws ArgumentNullException.
            InfoMessages = new List<string>(infoMessages);
            CallbackInterface = dtmCallbackInterface;
            DtmIdentInfo = dtmIdentInfo;
        }
        #endregion
    }
    #endregion

    /// <summary>
    /// Delegate for the build progress event.
    /// </summary>
    /// <param name="sender">Sender of the event.</param>
    /// <param name="progress">Progress value 0-100%.</param>
    /// <param name="message">Status message.</param>
    internal delegate void BuildProgressEventHandler(object sender, int progress, string message);

    /// <summary>
    /// Delegate for the build finished event.
    /// </summary>
    /// <param name="sender">Sender of the event.</param>
    /// <param name="dtmCatalogDataset">The build DTM catalog dataset.</param>
    /// <param name="resultMessage">A result message.</param>
    internal delegate void BuildFinishedEventHandler(object sender, DTMCatalogDataset dtmCatalogDataset, string resultMessage);

    /// <summary>
    /// A delegate that handles a found FDT 1.2.x DTM event.
    /// </summary>
    /// <param name="sender">Object that has raised the event.</param>
    /// <param name="args">Argument of the event.</param>
    internal delegate void FoundFdt12xDtmEventHandler(object sender, FoundFdt12xDtmEventArgs args);

    /// <summary>
    /// A delegate that handles a found FDT 1.2.x DTM loaded event.
    /// </summary>
    /// <param name="sender">Object that has raised the event.</param>
    /// <param name="args">Argument of the event.</param>
    internal delegate void FoundFdt12xDtmLoadedEventHandler(object sender, FoundFdt12xDtmLoadedEventArgs args);

    /// <summary>
    /// A delegate that handles a DTM scan event.
    /// </summary>
    /// <param name="sender">Object that has raised the event.</param>
    /// <param name="invokeId">The InvokeId of the scan canceled.</param>
    /// <param name="xmlResult">The Xml result of the scan.</param>
    internal delegate void DTMScanEventHandler(object sender, string invokeId, string xmlResult);
}
