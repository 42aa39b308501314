using System;
using Fdt.Frame.ImportExport;
using MelmeNix.DtmRuntime;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.Runtime.FdtVersioning
{
    /// <summary>
    /// The FDT major versions and which of them a catalog entry, type, DTM or channel belongs to; the factories of
    /// the version runtimes are indexed by it.
    /// </summary>
    internal static class FdtVersions
    {
        public const int Fdt1 = 1;
        public const int Fdt2 = 2;
        public const int Fdt3 = 3;

        public static int GetMajor(IDeviceTypeInfoEntry deviceTypeInfoEntry)
        {
            return deviceTypeInfoEntry.FdtVersion.Major;
        }

        public static int GetMajor(ITypeInfoProvider typeInfoProvider)
        {
            return typeInfoProvider.SupportedFDTVersion.Major;
        }

        public static int GetMajor(IDtmData dtmData)
        {
            return dtmData.FdtVersion.Major;
        }

        public static int GetMajor(IDtmContainer dtmContainer)
        {
            return dtmContainer.DtmDeviceTypeInfo.SupportedFDTVersion.Major;
        }

        public static int GetMajor(IDtmRuntimeListItem listItem)
        {
            return listItem.DtmData.FdtVersion.Major;
        }

        /// <summary>An exported FDT 1.2 DTM is an <see cref="Fdt1DtmNode"/>, an FDT 3 one an <see cref="Fdt3DtmNode"/>; other exported DTMs are FDT 2 ones.</summary>
        public static int GetMajor(DtmNode dtmNode)
        {
            if (dtmNode is Fdt1DtmNode)
            {
                return Fdt1;
            }

            return dtmNode is Fdt3DtmNode ? Fdt3 : Fdt2;
        }

        /// <summary>The FDT version whose communication channels of the environment these are.</summary>
        public static int GetMajor(IEnvironmentCommChannels environment)
        {
            if (environment is IEnvironmentCommChannelsFdt1)
            {
                return Fdt1;
            }

            return environment is IEnvironmentCommChannelsFdt3 ? Fdt3 : Fdt2;
        }
    }
}
