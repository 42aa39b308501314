// Stand-in for the FDT 2 common components: the object the frame asks for a DTM's catalogue information.
using System;
using Fdt.Dtm.Functions;
using Fdt.Frame;

namespace Fdt.Dtm
{
    public interface IDtmInfoBuilder : IDtmInformation, IDisposable
    {
        IStaticFunctionInformation StaticFunctions { get; }
        void Init(string dtmRootPath, string dtmInitData, ITrace trace);
    }
}
