// Stand-in for an FDT 3 DTM (the DTM maker's product): the stand-in FDT 3 DTM SimDtmFdt3 - a device on a simulated bus and its communication DTM.
using System;

namespace SimDtmFdt3
{
    /// <summary>The identities of the stand-in DTM: its DTM and device type ids, its protocol, its functions.</summary>
    public static class SimDtmFdt3Ids
    {
        /// <summary>The id of the DTM (DtmInfo.Id).</summary>
        public static readonly Guid DtmId = new Guid("{5E2A3C11-7B44-4D0E-9C1F-3A1D0F6E8B01}");

        /// <summary>The id of its device type (TypeInfo.Id).</summary>
        public static readonly Guid DeviceTypeId = new Guid("{5E2A3C11-7B44-4D0E-9C1F-3A1D0F6E8B02}");

        /// <summary>The id of its communication DTM type (the simulated bus' master, root of a topology).</summary>
        public static readonly Guid GatewayTypeId = new Guid("{5E2A3C11-7B44-4D0E-9C1F-3A1D0F6E8B03}");

        /// <summary>The communication channel of the communication DTM (the simulated bus).</summary>
        public const string SimBusChannelId = "SimBus";

        /// <summary>The simulated bus the device is a slave on.</summary>
        public static readonly Guid SimBusProtocolId = new Guid("{5E2A3C11-7B44-4D0E-9C1F-3A1D0F6E8B10}");

        public const string SimBusProtocolName = "SimBus";

        /// <summary>The format of the DTM's data set.</summary>
        public static readonly Guid DatasetFormatId = new Guid("{5E2A3C11-7B44-4D0E-9C1F-3A1D0F6E8B20}");

        public const string DtmName = "SimDtmFdt3";
        public const string DtmVendor = "MelmeNix stand-in";
        public const string DeviceTypeName = "SimDevice3 pressure transmitter";
        public const string GatewayTypeName = "SimBus3 communication";

        /// <summary>The key of the data subset holding the DTM's device type id.</summary>
        public const string TypeSubsetKey = "Type";

        /// <summary>The key of the data subset holding the device's address on the simulated bus.</summary>
        public const string AddressSubsetKey = "Address";

        /// <summary>The web user interface function (parameterization).</summary>
        public const int ParameterUiFunctionId = 1;

        /// <summary>The default address of the device on the simulated bus.</summary>
        public const string DefaultAddress = "1";

        /// <summary>The key of the data subset holding the parameter store in the frame's data set.</summary>
        public const string ParameterSubsetKey = "Parameters";

        /// <summary>The file names the deployment writes.</summary>
        public const string DtmManifestFile = "SimDtmFdt3.dtm";
        public const string WebUiManifestFile = "SimDtmFdt3.WebUi.xml";
        public const string WebUiPackageFile = "SimDtmFdt3.WebUi.zip";
        public const string WebUiStartPage = "index.html";
    }
}
