namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>The caller's environment for FDT 2 DTMs.</summary>
    public interface IEnvironmentFdt2
    {
        /// <summary>Communication channels offered to FDT 2 DTMs by the environment.</summary>
        IEnvironmentCommChannelsFdt2 EnvironmentCommChannelsFdt2 { get; }
    }

    /// <summary>The caller's environment for FDT 3 DTMs.</summary>
    public interface IEnvironmentFdt3
    {
        /// <summary>Communication channels offered to FDT 3 DTMs by the environment.</summary>
        IEnvironmentCommChannelsFdt3 EnvironmentCommChannelsFdt3 { get; }
    }

    /// <summary>Hosts a DTM user interface that runs in another process or domain.</summary>
    public interface IEnvironmentDtmUiHostRemote
    {
        /// <summary>Hosts the Windows Forms control of a DTM user interface (FDT 2) in the window.</summary>
        void AddWinFormsControl(System.Windows.Forms.Control userControl);
    }
}

namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>Communication channels the environment offers to FDT 2 DTMs.</summary>
    public interface IEnvironmentCommChannelsFdt2 : IEnvironmentCommChannels
    {
        /// <summary>The FDT 2 communication channel of the environment with the given id.</summary>
        Fdt.Communication.ICommunicationChannel GetChannelReference(string channelId);
    }

    /// <summary>Communication channels the environment offers to FDT 3 DTMs.</summary>
    public interface IEnvironmentCommChannelsFdt3 : IEnvironmentCommChannels
    {
        /// <summary>The FDT 3 communication channel of the environment with the given id.</summary>
        Fdt.Communication.ICommunicationChannel GetChannelReference(string channelId);
    }
}
