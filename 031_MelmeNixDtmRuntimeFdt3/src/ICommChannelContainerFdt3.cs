namespace MelmeNix.DtmRuntime.Fdt3
{
    internal interface ICommChannelContainerFdt3
    {
    }
}
