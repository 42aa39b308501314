using System;

namespace MelmeNix.Runtime.Callbacks
{
    /// <version>
    /// FDT-Version: 6.0 or later.
    /// </version>
    /// <summary>
    /// This interface has to be implemented by the Frame Application. 
    /// </summary>
    public interface IMultiUserEnvironment
    {
        /// <summary>
        /// Called when DTM data could not be synchronized.
        /// </summary>
        bool DTMDataSynchronizationFailed(string dtmId);
    }
}
