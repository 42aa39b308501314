/*
 * Describes one DTM device type, including naming, vendor, protocols, data set formats, help and
 * icon, and can serialize itself to bytes. Being IComparable, providers can be sorted, and
 * ComparingValue is exposed as a string.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using Fdt;
using Fdt.Dtm;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Provides the type information of a DTM device type.
    /// </summary>
    public interface ITypeInfoProvider : IComparable
    {
        string Name { get; }
        string Version { get; }
        string Date { get; }
        string Vendor { get; }
        Guid ID { get; }
        FdtList<DeviceClassification> Classifications { get; }
        DtmCategory DTMType { get; }
        IReadOnlyCollection<BusProtocol> SupportedProtocols { get; }
        IReadOnlyCollection<BusProtocol> RequiredProtocols { get; }
        IHelpInfo[] HelpInfos { get; }
        FDTVersion SupportedFDTVersion { get; }
        DatasetFormat CurrentDataSetFormat { get; }
        FdtList<DatasetFormat> SupportedDataSetFormats { get; }
        Icon DeviceIcon { get; }
        string Descriptor { get; }
        string Identifier { get; }
        string ComparingValue { get; }
        /// <summary>
        /// IRuntimeFactory.DeserializeTypeInfoProvider takes such a byte array plus an FDT major
        /// version to rebuild a provider.
        /// </summary>
        byte[] Serialize();
    }
}
