using System;

namespace MelmeNix.Runtime.Callbacks
{
    /// <version>
    /// FDT-Version: 6.0 or later.
    /// </version>
    public interface IEnvironmentDtmUiHostAsync
    {
        /// <summary>
        /// Hosts a native window handle as part of the DTM user interface.
        /// </summary>
        void AddHwnd(IntPtr hostHwnd);
    }
}
