using System;

namespace MelmeNix.Runtime.Fdt1Runtime
{
    /// <summary>
    /// Bitmask indicating the types of supported channels
    /// </summary>
    [Flags]
    internal enum ChannelTypes
    {
        /// <summary>
        /// Bit flags; for example Communication | ProcessValue = 5.
        /// </summary>
        Communication = 1,
        ModuleSlot = 2,
        ProcessValue = 4
    }
}
