using System;
using System.Collections.Generic;
using Fdt.Dtm;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.DtmRuntime.Fdt3.Registration;
using MelmeNix.DtmRuntime.Fdt3.Resources;
using MelmeNix.Runtime.Persistence.Utilities;
using MelmeNix.Runtime.Utilities.Fdt3;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    ///     Provides access to the DTM device catalog.
    /// </summary>
    internal class DtmCatalogFdt3 : BaseAspectsFdt3, IDtmRuntimeCatalogFdt3, IDtmCatalogFdt3
    {
        /// <summary>
        /// Catalog of DTM device types, backed by the catalog service and a dataset whose FDT 3
        /// identifications Load reads in.
        /// </summary>
        private readonly IDTMCatalog m_dtmCatalog;
        private readonly IDeviceIdentInfoManagerFdt3 m_deviceIdentInfoManager;
        private DTMCatalogDataset m_dataset;

        /// <summary>
        ///     Initializes a new instance of the <see cref="DtmCatalogFdt3" /> class.
        /// </summary>
        /// <param name="baseAspects"> Provides resources related to culture and logging. </param>
        /// <param name="dtmCatalog"> DTM associated catalog of devices.</param>
        /// <param name="dataset">collection of set of device types and associated devices as dataset</param>
        /// <exception cref="System.InvalidOperationException">catalog is not initialized</exception>
        public DtmCatalogFdt3(IBaseAspects baseAspects, IDTMCatalog dtmCatalog, DTMCatalogDataset dataset) : base(baseAspects)
        {
            m_dtmCatalog = dtmCatalog;
            Dataset = dataset;

            // This manager is created before the IoC registration, which only happens if none is
            // registered yet; an earlier registered instance is kept and can differ from the one
            // this catalog uses.
            m_deviceIdentInfoManager = InternalFactoryFdt3.CreateDeviceIdentInfoManager(this, dtmCatalog);

            if(IocContainer.IsRegistered<IDeviceIdentInfoManagerFdt3>() == false)
            {
                IocContainer.RegisterInstance(m_deviceIdentInfoManager, true);
            }
        }

        private DTMCatalogDataset Dataset
        {
            get
            {
                return m_dataset;
            }
            set
            {
                m_dataset = value;
            }
        }

        ICatalogBuilder IDtmRuntimeCatalog.CreateCatalogBuilder(IBaseAspects baseAspects)
        {
            return new CatalogBuilderFdt3(baseAspects, m_deviceIdentInfoManager);
        }

        /// <summary>
        ///     Queries the DTM catalog for the device type with the corresponding Fdt3 device identification.
        /// </summary>
        /// <param name="deviceIdentInfo"> The Fdt3 device identification. Used to identify a physical device. </param>
        /// <exception cref="RuntimeFrameException">
        ///     No DeviceTypeRow found for the given IDeviceType.
        ///     - or -
        ///     More than one DeviceTypeRow found for the given IDeviceType.
        /// </exception>
        /// <returns> Infomation about the DeviceType</returns>
        IDeviceTypeInfoEntry IDtmCatalogFdt3.DeviceTypeQuery(DeviceIdentInfo deviceIdentInfo)
        {
            // Get DeviceType for DeviceIdent
            var deviceTypeId = m_deviceIdentInfoManager.GetDeviceTypeId(deviceIdentInfo);
            // Check if one is found
            if(deviceTypeId == Guid.Empty)
            {
                // An empty id means no device type matched the identification.
                throw new RuntimeFrameException(this, DtmRuntimeFdt3Resources.RuntimeFrameExceptionDeviceTypeQueryFailed);
            }

            // the expression that will be given to the filter expression
            var deviceTypeExpression = $"ID='{deviceTypeId}'";
            var deviceTypes = m_dtmCatalog.DeviceTypeQuery(deviceTypeExpression, null);

            // Zero matches and more than one match are both errors; only a single unique row is
            // returned.
            if(deviceTypes.Length != 1)
            {
                throw new RuntimeFrameException(this, DtmRuntimeFdt3Resources.RuntimeFrameExceptionDeviceTypeQueryFailed);
            }

            return deviceTypes[0];
        }

        /// <summary>
        ///     Queries the DTM catalog for devices matching the corresponding bus protocol and guidProtocol.
        /// </summary>
        /// <param name="protocolId"> Guid Protocol. </param>
        /// <param name="busProtocol"> Bus protocol.</param>
        /// <returns> Information about all existing devices.</returns>
        DeviceIdentInfo[] IDtmCatalogFdt3.DeviceIdentInfoByProtocolQuery(Guid protocolId, BusProtocol busProtocol)
        {
            return m_deviceIdentInfoManager.GetDeviceIdentInfoByCategory(protocolId, busProtocol).ToArray();
        }

        /// <summary>
        ///     Searches all device <see cref="DeviceIdent" /> entries in the DTM catalog that matches the given device look up
        ///     result information.
        /// </summary>
        /// <param name="deviceScanInfo">DeviceScanInfo with device look up result information</param>
        /// <returns>List of all device types that matches the <see cref="DeviceScanInfo" />.</returns>
        MatchingDeviceResult[] IDtmCatalogFdt3.DeviceTypesMatchingDeviceScanInfoQuery(DeviceScanInfo deviceScanInfo)
        {
            if(deviceScanInfo == null)
            {
                throw new ArgumentNullException(nameof(deviceScanInfo));
            }

            var manager = IocContainer.Resolve<DtmInterop.IDeviceMatchingManager>();
            var result = manager.MatchDeviceScanInfoFdt3(deviceScanInfo);
            return result.ToArray();
        }

        /// <summary>
        ///     Loads and prepare the contents of the device type catalog.
        /// </summary>
        /// <exception cref="System.Exception">No unique device type was found for an Fdt3 device identification</exception>
        public void Load()
        {
            var serializer = new StandardSerializer(null);

            // Only rows whose DTM info has FDT major version 3 are loaded; rows with missing info
            // or other versions are skipped.
            foreach(var id in Dataset.DeviceIdentification)
            {
                var type = id.DeviceTypeRow.DTMInfoRow;

                if(type?.FdtVersionRow?.Major == 3)
                {
                    // FDTXML holds base64-encoded serialized DeviceIdentInfo; bad base64 throws
                    // FormatException and stops the load.
                    var deviceIdentInfo = serializer.Deserialize<DeviceIdentInfo>(Convert.FromBase64String(id.FDTXML), UtilitiesFdt3Factory.CreateTypeResolver(this));

                    var deviceType = m_dtmCatalog.DeviceTypeQuery($"DeviceTypeID='{id.DeviceTypeID}'", string.Empty);
                    // Each identification must resolve to exactly one device type, otherwise the
                    // load aborts with a bare Exception.
                    if(deviceType == null || deviceType.Length != 1)
                    {
                        throw new Exception();
                    }

                    m_deviceIdentInfoManager.AddDeviceIdent(deviceIdentInfo, deviceType[0].Id, new BusProtocol(id.ProtocolID, null));
                }
            }

            // Runs only after every row has been added; an exception earlier in the loop skips it.
            m_deviceIdentInfoManager.ConfirmUpdate();
        }
    }
}
