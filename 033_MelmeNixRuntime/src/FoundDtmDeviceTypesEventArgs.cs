using System;
using System.Collections.Generic;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Provides information about completion of loading a DTM.
    /// 
    /// 
    /// - Located FDT DTMs have been created and not yet destroyed and are listed at catalog hierarchy.
    /// 
    /// 
    /// </summary>
    public class FoundDtmDeviceTypesEventArgs : EventArgs
    {

        /// <summary>
        /// Constructs event arguments.
        /// </summary>
        /// <param name="addedDeviceTypes">Enumerator of added devices.</param>
        /// <param name="removedDeviceTypes">Enumerator of removed devices.</param>
        public FoundDtmDeviceTypesEventArgs(IEnumerable<IDTMScanIdent> addedDeviceTypes, IEnumerable<IDTMScanIdent> removedDeviceTypes)
        {
            // Both sequences are stored by reference without being copied or checked for null, so
            // handlers should allow for null values. They may also see later changes to the
            // sequences or enumerate them lazily.
            this.AddedDeviceTypes = addedDeviceTypes;
            this.RemovedDeviceTypes = removedDeviceTypes;
        }

        /// <summary>
        /// Enumerator of added devices.    
        /// </summary>
        public readonly IEnumerable<IDTMScanIdent> AddedDeviceTypes;

        /// <summary>
        /// Enumerator of removed devices.    
        /// </summary>
        public readonly IEnumerable<IDTMScanIdent> RemovedDeviceTypes;
    }
}
