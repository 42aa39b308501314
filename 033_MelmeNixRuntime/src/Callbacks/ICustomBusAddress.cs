using System;

namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>
    /// A protocol specific bus address.
    /// </summary>
    public interface ICustomBusAddress
    {
        /// <summary>
        /// DisplayAddress is shown to the user, and SortAddress is used for ordering.
        /// </summary>
        string DisplayAddress { get; }
        string SortAddress { get; }
        Guid ProtocolId { get; }
        FDTVersion FdtVersion { get; }
        /// <summary>
        /// Changes the address, which may change both DisplayAddress and SortAddress.
        /// </summary>
        void ChangeAddress(string address);
    }
}
