namespace MelmeNix.Runtime
{
    /// <summary>The kind of an FDT 1.2 DTM (the host's counterpart of the FDT DTM category).</summary>
    internal enum DTMType
    {
        device,
        communication,
        gateway,
        module,
        block
    }
}
