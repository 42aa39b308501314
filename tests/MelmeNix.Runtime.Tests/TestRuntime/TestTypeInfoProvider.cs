using System;
using System.Collections.Generic;
using System.Drawing;
using System.Text;
using Fdt;
using Fdt.Dtm;
using MelmeNix.Runtime;

namespace MelmeNix.Runtime.Tests.TestRuntime
{
    /// <summary>Device type information of a test device type (FDT 3.0 in the runtime's version slot 3).</summary>
    public sealed class TestTypeInfoProvider : ITypeInfoProvider
    {
        public TestTypeInfoProvider(TestDeviceType type)
        {
            Type = type ?? throw new ArgumentNullException(nameof(type));
        }

        public TestDeviceType Type { get; }

        public string Name => Type.Name;

        public string Version => "1.0";

        public string Date => "2020-01-01";

        public string Vendor => "Test vendor";

        public Guid ID => Type.Id;

        public FdtList<DeviceClassification> Classifications => new FdtList<DeviceClassification>();

        public DtmCategory DTMType => Type.Category;

        public IReadOnlyCollection<BusProtocol> SupportedProtocols => Type.Supported;

        public IReadOnlyCollection<BusProtocol> RequiredProtocols => Type.Required;

        public IHelpInfo[] HelpInfos => new IHelpInfo[0];

        public FDTVersion SupportedFDTVersion => new FDTVersion(3, 0, 0, 0);

        public DatasetFormat CurrentDataSetFormat => null;

        public FdtList<DatasetFormat> SupportedDataSetFormats => new FdtList<DatasetFormat>();

        public Icon DeviceIcon => null;

        public string Descriptor => Name;

        public string Identifier => GuidConverter.GuidToString(ID);

        public string ComparingValue => Identifier + "/" + Version;

        /// <summary>The device type id as text (the runtime stores it with the DTM's data).</summary>
        public byte[] Serialize()
        {
            return Encoding.UTF8.GetBytes("<Frame Use=3/>" + GuidConverter.GuidToString(ID));
        }

        public static TestTypeInfoProvider Deserialize(byte[] data)
        {
            string text = Encoding.UTF8.GetString(data);
            var type = TestDeviceTypes.Find(GuidConverter.StringToGuid(text.Substring(text.IndexOf('{'))));
            return type == null ? null : new TestTypeInfoProvider(type);
        }

        public int CompareTo(object obj)
        {
            return string.CompareOrdinal(ComparingValue, (obj as ITypeInfoProvider)?.ComparingValue);
        }
    }
}
