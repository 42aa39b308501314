namespace MelmeNix.Runtime.Persistence.Version310
{
    /// <summary>
    /// Defines the topology node types.
    /// </summary>
    public enum TopologyNodeType : int 
    {
        /// <summary>
        /// Represents the communication channel node in a <see cref="Topology"/>.
        /// </summary>
        CommChannelNode = 1,

        /// <summary>
        /// Represents the DTM node in a <see cref="Topology"/>.
        /// </summary>
        DTMNode = 2
    }
}
