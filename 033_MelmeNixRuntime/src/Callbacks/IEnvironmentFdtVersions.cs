namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>The caller's environment for FDT 2 DTMs.</summary>
    public interface IEnvironmentFdt2
    {
    }

    /// <summary>The caller's environment for FDT 3 DTMs.</summary>
    public interface IEnvironmentFdt3
    {
    }

    /// <summary>Hosts a DTM user interface that runs in another process or domain.</summary>
    public interface IEnvironmentDtmUiHostRemote
    {
    }
}

namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>Communication channels the environment offers to FDT 2 DTMs.</summary>
    public interface IEnvironmentCommChannelsFdt2 : IEnvironmentCommChannels
    {
    }

    /// <summary>Communication channels the environment offers to FDT 3 DTMs.</summary>
    public interface IEnvironmentCommChannelsFdt3 : IEnvironmentCommChannels
    {
    }
}
