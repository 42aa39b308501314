using System;
using Fdt.Dtm;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.DtmRuntime.Fdt2.Registration;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using MelmeNix.Runtime.Persistence.Utilities;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    ///     Provides access to the DTM device catalog: the FDT 2 part of it (written like the FDT 3 runtime's
    ///     DtmCatalogFdt3, which is adapted from this class).
    /// </summary>
    internal class DtmCatalogFdt2 : BaseAspectsFdt2, IDtmRuntimeCatalog, IDtmCatalogFdt2
    {
        private readonly IDTMCatalog m_dtmCatalog;
        private readonly IDeviceIdentInfoManagerFdt2 m_deviceIdentInfoManager;
        private readonly DTMCatalogDataset m_dataset;

        /// <summary>
        ///     Initializes a new instance of the <see cref="DtmCatalogFdt2" /> class.
        /// </summary>
        /// <param name="baseAspects"> Provides resources related to culture and logging. </param>
        /// <param name="dtmCatalog"> DTM associated catalog of devices.</param>
        /// <param name="dataset">collection of set of device types and associated devices as dataset</param>
        public DtmCatalogFdt2(IBaseAspects baseAspects, IDTMCatalog dtmCatalog, DTMCatalogDataset dataset) : base(baseAspects)
        {
            m_dtmCatalog = dtmCatalog;
            m_dataset = dataset;

            // An instance registered earlier is kept; this catalog uses its own.
            m_deviceIdentInfoManager = InternalFactoryFdt2.CreateDeviceIdentInfoManager(this, dtmCatalog);

            if (IocContainer.IsRegistered<IDeviceIdentInfoManagerFdt2>() == false)
            {
                IocContainer.RegisterInstance(m_deviceIdentInfoManager, true);
            }
        }

        ICatalogBuilder IDtmRuntimeCatalog.CreateCatalogBuilder(IBaseAspects baseAspects)
        {
            return new CatalogBuilderFdt2(baseAspects, m_deviceIdentInfoManager);
        }

        /// <summary>
        ///     Queries the DTM catalog for the device type with the corresponding FDT 2 device identification.
        /// </summary>
        /// <exception cref="RuntimeFrameException">No or more than one device type found for the identification.</exception>
        IDeviceTypeInfoEntry IDtmCatalogFdt2.DeviceTypeQuery(DeviceIdentInfo deviceIdentInfo)
        {
            var deviceTypeId = m_deviceIdentInfoManager.GetDeviceTypeId(deviceIdentInfo);
            if (deviceTypeId == Guid.Empty)
            {
                throw new RuntimeFrameException(this, DtmRuntimeFdt2Resources.RuntimeFrameExceptionDeviceTypeQueryFailed);
            }

            var deviceTypes = m_dtmCatalog.DeviceTypeQuery($"ID='{deviceTypeId}'", null);
            if (deviceTypes.Length != 1)
            {
                throw new RuntimeFrameException(this, DtmRuntimeFdt2Resources.RuntimeFrameExceptionDeviceTypeQueryFailed);
            }

            return deviceTypes[0];
        }

        /// <summary>
        ///     Queries the DTM catalog for the device identifications of a device type and bus protocol.
        /// </summary>
        DeviceIdentInfo[] IDtmCatalogFdt2.DeviceIdentInfoByProtocolQuery(Guid protocolId, BusProtocol busProtocol)
        {
            return m_deviceIdentInfoManager.GetDeviceIdentInfoByCategory(protocolId, busProtocol).ToArray();
        }

        /// <summary>
        ///     All device types of the catalog whose device identification matches the given scan result.
        /// </summary>
        MatchingDeviceResult[] IDtmCatalogFdt2.DeviceTypesMatchingDeviceScanInfoQuery(DeviceScanInfo deviceScanInfo)
        {
            if (deviceScanInfo == null)
            {
                throw new ArgumentNullException(nameof(deviceScanInfo));
            }

            return m_deviceIdentInfoManager.MatchDeviceScanInfo(deviceScanInfo).ToArray();
        }

        /// <summary>
        ///     Loads the device identifications of the FDT 2 device types of the catalog.
        /// </summary>
        public void Load()
        {
            var serializer = new StandardSerializer();

            foreach (var id in m_dataset.DeviceIdentification)
            {
                var type = id.DeviceTypeRow.DTMInfoRow;

                if (type?.FdtVersionRow?.Major == InternalModuleInfo.MajorFdtVersion)
                {
                    var deviceIdentInfo = serializer.Deserialize<DeviceIdentInfo>(Convert.FromBase64String(id.FDTXML));

                    var deviceType = m_dtmCatalog.DeviceTypeQuery($"DeviceTypeID='{id.DeviceTypeID}'", string.Empty);
                    if (deviceType == null || deviceType.Length != 1)
                    {
                        throw new RuntimeFrameException(this, DtmRuntimeFdt2Resources.RuntimeFrameExceptionDeviceTypeQueryFailed);
                    }

                    m_deviceIdentInfoManager.AddDeviceIdent(deviceIdentInfo, deviceType[0].Id, new BusProtocol(id.ProtocolID, null));
                }
            }

            m_deviceIdentInfoManager.ConfirmUpdate();
        }
    }
}
