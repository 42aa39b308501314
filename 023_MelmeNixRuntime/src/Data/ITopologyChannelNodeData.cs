namespace MelmeNix.Runtime.Data
{
    using Fdt;
    using System.Collections.Generic;

    /// <summary>
    /// This interface defines all methods and properties to access the persistent data of a topology channel node. 
    /// </summary>
    internal interface ITopologyChannelNodeData : ITopologyNodeData, ILockable, IFlushable, ICustomizable, System.IDisposable
    {
        /// <summary>
        /// Caption shown for the channel.
        /// </summary>
        string ChannelCaption { get; set; }
        BusCategory[] SupportedProtocols { get; set; }
        /// <summary>
        /// ChannelIDs and ChannelLabels are parallel lists that must stay the same length.
        /// </summary>
        IList<string> ChannelIDs { get; }
        IList<string> ChannelLabels { get; }
    }
}
