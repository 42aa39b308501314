/*
 * Describes one catalogue entry. Identity and persistent data come from the two base interfaces.
 * Read-only properties describe the device type, DTM version, vendor, protocols and images.
 * Visibility is read through Visible and changed only through BeginSetVisible/EndSetVisible, each
 * change having its own events. Changed with ChangedEvent reports modifications of the node.
 */
using System;
using System.Drawing;
using System.Collections.ObjectModel;

namespace JALREFEN.Interfaces
{
    public interface IQuaneVelCatalogueNode : JALREFEN.Interfaces.IQuaneVelDescriptor, JALREFEN.Interfaces.IQuaneVelNodePersistentData
    {
        #region Interface

        bool Changed { get; }

        event System.EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> ChangedEvent;

        String Description { get; }

        Bitmap DeviceBitmap { get; }

        /// <summary>
        /// Exposed only as IQuaneVelDescriptor, so a caller sees Id, Version and ObjectTyp unless
        /// it knows the concrete type.
        /// </summary>
        JALREFEN.Interfaces.IQuaneVelDescriptor DeviceObject { get; }

        String DeviceTypeId { get; }

        string FDTDeviceType { get; }

        String DeviceTypeVersion { get; }  //Shortcut für Dev.Typ Management

        String DeviceTypeVersionDate { get; }  //Shortcut für Dev.Typ Management

        String DTMVersion { get; }  //Shortcut für Dev.Typ Management

        String DTMVersionDate { get; }  //Shortcut für Dev.Typ Management

        String DTMId { get; }

        String Group { get; }

        Icon Icon { get; }

        String Name { get; }

        bool PrivateNode { get; }

        String ProgId { get; }

        /// <summary>
        /// can be used to get the full path where
        /// dtm files can be found.
        /// </summary>
        String DtmRootPath { get; }

        /// <summary>
        /// RequiredProtocols and SupportedProtocols are separate read-only lists of the same
        /// QuaneVelProtocol type.
        /// </summary>
        System.Collections.ObjectModel.ReadOnlyCollection<JALREFEN.Classes.QuaneVelProtocol> RequiredProtocols { get; }

        System.IAsyncResult BeginSetVisible(string invokeid, bool visible, AsyncCallback callback, object state);

        bool EndSetVisible(System.IAsyncResult asyncResult);

        event System.EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> SetVisibleEvent;

        String SpecVersion { get; }

        System.Collections.ObjectModel.ReadOnlyCollection<JALREFEN.Classes.QuaneVelProtocol> SupportedProtocols { get; }

        /// <summary>
        /// A synchronous yes/no query for one use-case value, unlike the asynchronous visibility
        /// change.
        /// </summary>
        bool UseCaseSupported(JALREFEN.Enumerations.QuaneVelEnumDeviceUseCase usecase);

        String Vendor { get; }

        bool Visible { get; }

        event System.EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> VisibleEvent;

        #endregion
    }
}
