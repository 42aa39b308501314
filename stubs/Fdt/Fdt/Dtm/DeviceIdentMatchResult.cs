// Stand-in for the FDT 2 common components: result of matching a device ident against scan info.
using System;

namespace Fdt.Dtm
{
    [Serializable]
    public class DeviceIdentMatchResult
    {
        public DeviceIdentMatchResult(MatchLevel matchLevel)
        {
            MatchLevel = matchLevel;
        }

        public MatchLevel MatchLevel { get; set; }
    }
}
