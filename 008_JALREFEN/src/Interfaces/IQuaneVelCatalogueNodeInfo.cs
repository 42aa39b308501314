/*
 * Supplies extra details about a catalogue node: classifications, dataset formats, device variants
 * and documents as read-only lists, plus an asynchronous identification query for a given protocol
 * id.
 */
using System;
using JALREFEN.Classes;
using System.Collections.ObjectModel;

namespace JALREFEN.Interfaces
{
    public interface IQuaneVelCatalogueNodeInfo
    {
        #region Interface

        string ClassificationDomain { get; }

        ReadOnlyCollection<QuaneVelClassification> Classifications { get; }

        /// <summary>
        /// A single value held apart from the DataSetFormats list.
        /// </summary>
        QuaneVelDatasetFormat CurrentDatasetFormat { get; }

        ReadOnlyCollection<QuaneVelDatasetFormat> DataSetFormats { get; }

        System.Collections.ObjectModel.ReadOnlyCollection<JALREFEN.Classes.QuaneVelDeviceVariant> DeviceVariants { get; }

        System.Collections.ObjectModel.ReadOnlyCollection<JALREFEN.Classes.QuaneVelDocument> Documents { get; }

        System.IAsyncResult BeginGetIdentificationInformation(string invokeid, string protocollid, AsyncCallback callback, object state);

        /// <summary>
        /// Returns a plain Object, so the caller has to cast it to whatever type the implementation
        /// produces.
        /// </summary>
        Object EndGetIdentificationInformation(System.IAsyncResult asyncResult);

        event System.EventHandler<JALREFEN.EventArgs.QuaneVelEventActionIdentificationInformationArgs> GetIdentificationInformationEvent;

        System.Collections.ObjectModel.ReadOnlyCollection<JALREFEN.Classes.QuaneVelProtocol> SupportedScanProtocols { get; }

        #endregion
    }
}
