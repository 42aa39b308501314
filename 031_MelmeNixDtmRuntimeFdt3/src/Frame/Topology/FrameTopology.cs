namespace MelmeNix.DtmRuntime.Fdt3.Frame.Topology
{
    internal class FrameTopology
    {
    }
}
