using System;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Raised for each DTM that a catalog update finds; a handler may keep it out of the catalog by setting
    /// <see cref="UseForDTMCatalogue"/> to false. The FDT version runtimes derive their own arguments from it.
    /// </summary>
    public class FoundDtmEventArgs : EventArgs
    {
        public FoundDtmEventArgs(string dtmUri)
        {
            DtmUri = dtmUri;
            UseForDTMCatalogue = true;
        }

        /// <summary>Where the DTM was found (ProgId, manifest path, ...).</summary>
        public string DtmUri { get; private set; }

        /// <summary>Major FDT version of the DTM (1, 2 or 3).</summary>
        public virtual int MajorFdtVersion
        {
            get { return 0; }
        }

        public bool UseForDTMCatalogue { get; set; }
    }

    /// <summary>
    /// Raised for each found DTM once it was loaded to read its information; the handler may still leave it out.
    /// </summary>
    public class FoundDtmLoadedEventArgs : EventArgs
    {
        public FoundDtmLoadedEventArgs(string dtmUri)
        {
            DtmUri = dtmUri;
            UseForDTMCatalogue = true;
        }

        public string DtmUri { get; private set; }

        public virtual int MajorFdtVersion
        {
            get { return 0; }
        }

        public bool UseForDTMCatalogue { get; set; }
    }

    /// <summary>
    /// A device type found by a catalog update, before it is taken into the catalog.
    /// </summary>
    public class FoundDtmDeviceTypeInfo
    {
        public FoundDtmDeviceTypeInfo(int id, IDeviceTypeInfoEntry deviceTypeInfo)
        {
            ID = id;
            DeviceTypeInfo = deviceTypeInfo;
            UseForDtmCatalogue = true;
        }

        /// <summary>Id of the device type's row in the catalog data set.</summary>
        public int ID { get; private set; }

        public IDeviceTypeInfoEntry DeviceTypeInfo { get; private set; }

        public bool UseForDtmCatalogue { get; set; }
    }

    /// <summary>
    /// A DTM user interface function was initialized.
    /// </summary>
    public class DtmUiFunctionInitializedEventArgs : EventArgs
    {
        /// <summary>System tag (DTM id) of the DTM whose user interface it is.</summary>
        public string DtmSystemTag { get; set; }

        /// <summary>The id of the opened user interface (the FDT 2 and FDT 3 runtimes set a Guid).</summary>
        public System.Guid InvokeId { get; set; }

        /// <summary>The FDT function id of the user interface function.</summary>
        public int FunctionId { get; set; }

        /// <summary>Whether the user interface came up.</summary>
        public bool IsSucceeded { get; set; }

        /// <summary>Why it did not.</summary>
        public System.Exception FailedReason { get; set; }
    }
}
