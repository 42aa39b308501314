using System;
using Fdt;
using Fdt.Dtm.Functions;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// A static function of an FDT 2 device type, executed without the DTM being started.
    /// </summary>
    public interface IStaticFunctionProxyFdt2 : IDisposable
    {
        Guid StaticFunctionTag { get; }

        StaticFunctionInfo StaticFunctionInfo { get; }

        IStaticFunctionEventsFdt2 Events { get; }

        void Execute(int functionId, FdtList<FunctionArgument> inputParameters);

        void CancelExecute();
    }
}
