namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// The FDT 2 runtime's factory as its own state machine uses it (its type info providers of changed active types).
    /// </summary>
    internal interface IRuntimeFactoryFdt2 : IDtmRuntimeFactoryFdt2
    {
    }
}
