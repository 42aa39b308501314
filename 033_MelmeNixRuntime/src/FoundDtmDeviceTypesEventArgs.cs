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
        /// <summary>The device types a catalog update found, before they are taken into the catalog.</summary>
        public FoundDtmDeviceTypesEventArgs(FoundDtmDeviceTypeInfo[] foundDtmDeviceTypeInfos)
        {
            // Copies the caller's array so later changes to it do not alter the event data.
            this.foundDtmDeviceTypeInfos = foundDtmDeviceTypeInfos != null ? new List<FoundDtmDeviceTypeInfo>(foundDtmDeviceTypeInfos) : new List<FoundDtmDeviceTypeInfo>();
        }

        private readonly List<FoundDtmDeviceTypeInfo> foundDtmDeviceTypeInfos = new List<FoundDtmDeviceTypeInfo>();

        /// <summary>A handler keeps a device type out of the catalog by clearing its UseForDtmCatalogue.</summary>
        public FoundDtmDeviceTypeInfo[] FoundDtmDeviceTypeInfos
        {
            get { return foundDtmDeviceTypeInfos.ToArray(); }
        }

        public readonly IEnumerable<IDTMScanIdent> AddedDeviceTypes;

        /// <summary>
        /// Enumerator of removed devices.    
        /// </summary>
        public readonly IEnumerable<IDTMScanIdent> RemovedDeviceTypes;
    }
}
