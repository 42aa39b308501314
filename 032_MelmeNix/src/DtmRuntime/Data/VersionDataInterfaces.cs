using System;

namespace MelmeNix.DtmRuntime.Data
{
    /// <summary>The DTM data's members for FDT 1.2 DTMs.</summary>
    public interface IDtmDataFdt1
    {
    }

    /// <summary>The DTM data's members for FDT 2 DTMs.</summary>
    public interface IDtmDataFdt2
    {
    }

    /// <summary>The DTM data's members for FDT 3 DTMs.</summary>
    public interface IDtmDataFdt3
    {
    }
}
