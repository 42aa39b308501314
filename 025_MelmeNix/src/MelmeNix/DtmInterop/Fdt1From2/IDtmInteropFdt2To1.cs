namespace MelmeNix.DtmInterop.Fdt1From2
{
    /// <summary>Marks the FDT 1.2 view (COM interfaces) of an FDT 2 DTM.</summary>
    internal interface IDtmInteropFdt2To1
    {
    }
}
