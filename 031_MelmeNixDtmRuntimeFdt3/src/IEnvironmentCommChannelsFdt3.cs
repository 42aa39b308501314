namespace MelmeNix.Runtime.Callbacks
{
    public interface IEnvironmentCommChannelsFdt3
    {
    }
}
