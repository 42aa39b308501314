using System;
using Fdt;
using Fdt.Dtm.Functions;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// A static function (version 2) of an FDT 2 device type, executed on a list of network data items.
    /// </summary>
    public interface IStaticFunction2ProxyFdt2 : IDisposable
    {
        Guid StaticFunctionTag { get; }

        StaticFunctionInfo StaticFunctionInfo { get; }

        IStaticFunctionEventsFdt2 Events { get; }

        void Execute(int functionId, FdtList<FunctionArgument> inputParameters);

        void CancelExecute();
    }
}
