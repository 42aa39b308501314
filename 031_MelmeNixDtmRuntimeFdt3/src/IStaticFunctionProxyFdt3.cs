using System;
using Fdt;
using Fdt.Dtm.Functions;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// A static function of an FDT 3 device type, executed on a DTM in the project without the DTM being started.
    /// </summary>
    public interface IStaticFunctionProxyFdt3 : IDisposable
    {
        Guid StaticFunctionTag { get; }

        StaticFunctionInfo StaticFunctionInfo { get; }

        IStaticFunctionEventsFdt3 Events { get; }

        void Execute(int functionId, FdtList<FunctionArgument> inputParameters);

        void CancelExecute();
    }
}
