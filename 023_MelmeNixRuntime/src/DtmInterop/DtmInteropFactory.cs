using System;
using System.Collections.Generic;
using System.Linq;
using MelmeNix.Runtime;

namespace MelmeNix.DtmInterop
{
    /// <summary>
    /// Matches FDT 2/3 scan results against the catalog's device identifications.
    /// </summary>
    public interface IDeviceMatchingManager
    {
        List<MatchingDeviceResult> MatchDeviceScanInfoFdt3(Fdt.Dtm.DeviceScanInfo scanInfo);
    }

    /// <summary>
    /// Decides across FDT versions whether a DTM may be replaced by another device type.
    /// </summary>
    public interface IDtmInteropManager
    {
        bool ValidateReplaceOnDatasetFormat(ITypeInfoProvider oldType, ITypeInfoProvider newType, out string errorMessage);
    }

    /// <summary>
    /// Creates the interop parts of the runtime and registers them where the project finds them.
    /// </summary>
    public static class DtmInteropFactory
    {
        public static IDeviceMatchingManager CreateDeviceMatchingManager(IBaseAspects baseAspects, IDTMCatalog dtmCatalog)
        {
            return new DeviceMatchingManager(dtmCatalog);
        }

        /// <summary>Registers the interop manager in the project's container (once).</summary>
        public static void RegisterTypeInModule(IBaseAspects baseAspects)
        {
            if (!baseAspects.IocContainer.IsRegistered<IDtmInteropManager>())
            {
                baseAspects.IocContainer.RegisterInstance<IDtmInteropManager>(new DtmInteropManager(), true);
            }
        }

        private sealed class DeviceMatchingManager : IDeviceMatchingManager
        {
            private readonly IDTMCatalog dtmCatalog;

            public DeviceMatchingManager(IDTMCatalog dtmCatalog)
            {
                this.dtmCatalog = dtmCatalog;
            }

            /// <summary>
            /// The catalog identifications of the scanned protocol whose device ident fits the scan information.
            /// </summary>
            public List<MatchingDeviceResult> MatchDeviceScanInfoFdt3(Fdt.Dtm.DeviceScanInfo scanInfo)
            {
                if (scanInfo == null)
                {
                    throw new ArgumentNullException("scanInfo");
                }

                var results = new List<MatchingDeviceResult>();
                string filter = string.Concat(IdentAttribute.ProtocolIDentPropertyFilter, scanInfo.ProtocolId, IdentAttribute.ProtocolIDentPropertyFilter2);
                foreach (IDeviceIdentificationEntry entry in dtmCatalog.DeviceIdentificationQuery(filter, string.Empty))
                {
                    // The catalog keeps the identification as Base64 of its serialized form.
                    Fdt.Dtm.DeviceIdentInfo identInfo = string.IsNullOrEmpty(entry.FdtXml)
                        ? null
                        : new MelmeNix.Runtime.Persistence.Utilities.StandardSerializer().Deserialize<Fdt.Dtm.DeviceIdentInfo>(Convert.FromBase64String(entry.FdtXml));
                    if (identInfo == null)
                    {
                        continue;
                    }

                    var matchResult = identInfo.Match(scanInfo);
                    if (matchResult.MatchLevel != Fdt.Dtm.MatchLevel.NotMatched)
                    {
                        results.Add(new Fdt2MatchingDeviceResult(matchResult, scanInfo, identInfo, entry));
                    }
                }

                return results;
            }
        }

        /// <summary>
        /// A device type may replace another when it can read the other's data set: its current format is the old
        /// one's, or the old format is among the ones it supports.
        /// </summary>
        private sealed class DtmInteropManager : IDtmInteropManager
        {
            public bool ValidateReplaceOnDatasetFormat(ITypeInfoProvider oldType, ITypeInfoProvider newType, out string errorMessage)
            {
                errorMessage = null;
                if (oldType == null || newType == null || oldType.CurrentDataSetFormat == null)
                {
                    return true;
                }

                Guid oldFormat = oldType.CurrentDataSetFormat.Id;
                bool readable = (newType.CurrentDataSetFormat != null && newType.CurrentDataSetFormat.Id == oldFormat)
                    || (newType.SupportedDataSetFormats != null && newType.SupportedDataSetFormats.Any(f => f != null && f.Id == oldFormat));
                if (!readable)
                {
                    errorMessage = string.Format(System.Globalization.CultureInfo.InvariantCulture,
                        "The device type {0} cannot read the data set format {1} of {2}.", newType.Name, oldFormat, oldType.Name);
                }

                return readable;
            }
        }
    }
}
