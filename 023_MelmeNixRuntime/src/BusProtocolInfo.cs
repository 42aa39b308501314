using System;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// A protocol of an FDT 1.2 DTM as engineering data of version 3.0.0 stored it: its FDT id, name and
    /// physical layers. Read back through <see cref="ObfuscationDeserializationHelper"/>.
    /// </summary>
    [Serializable]
    internal sealed class BusProtocolInfo
    {
        public BusProtocolInfo(string fdtUuid, string humanReadableName, PhysicalLayerInfo[] physicalLayerInfos)
        {
            FdtUuid = fdtUuid;
            HumanReadableName = humanReadableName;
            PhysicalLayerInfos = physicalLayerInfos;
        }

        public string FdtUuid { get; private set; }

        public string HumanReadableName { get; private set; }

        public PhysicalLayerInfo[] PhysicalLayerInfos { get; private set; }

        /// <summary>A physical layer of the protocol.</summary>
        [Serializable]
        internal sealed class PhysicalLayerInfo
        {
            public string FdtUuid { get; set; }

            public string HumanReadableName { get; set; }
        }
    }
}
