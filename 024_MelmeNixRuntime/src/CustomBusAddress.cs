using System;
using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// A fixed bus address whose values are set once in a derived type's constructor and never
    /// change afterwards.
    /// </summary>
    public class CustomBusAddress : ICustomBusAddress
    {
        private readonly FDTVersion _fdtVersion;
        private readonly string _displayAddress;
        private readonly string _sortAddress;
        private readonly Guid _protocolId;

        /// <summary>
        /// Only subclasses can create an instance. No argument is checked, so null strings are
        /// stored as given.
        /// </summary>
        protected CustomBusAddress(Guid protocolId, string displayAddress, string sortAddress, FDTVersion fdtVersion)
        {
            _sortAddress    = sortAddress;
            _displayAddress = displayAddress;
            _protocolId     = protocolId;
            _fdtVersion     = fdtVersion;
        }

        public FDTVersion FdtVersion => _fdtVersion;

        /// <summary>
        /// Always throws, whatever the argument, so the address stays read-only.
        /// </summary>
        public void ChangeAddress(string address) => throw new NotSupportedException("The custom bus address can't be changed.");

        /// <summary>
        /// Gets the addresse displayed to the user
        /// </summary>
        public string DisplayAddress => _displayAddress;

        /// <summary>
        /// Gets the addresse for sorting the addresses
        /// </summary>
        public string SortAddress => _sortAddress;

        /// <summary>
        /// Protocol Id used for the bus communication
        /// </summary>
        public Guid ProtocolId => _protocolId;
    }
}
