/*
 * Event arguments that carry the device-type infos found for a DTM as their own private list. The
 * constructor copies the given array into that list. The property hands back a fresh array on
 * every read, so callers cannot change the stored contents.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;

namespace MelmeNix.Runtime
{
    [Serializable]
    [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId = "Dtm",
        Justification =
            "Unfortunately, this is some published API that was originally written in .NET 1.1. It cannot be changed anymore without breaking the API.")]
    internal sealed class Fdt12xFoundDtmDeviceTypesEventArgs : EventArgs
    {
        /// <summary>
        /// Owned copy of the constructor's input. No other code in this class changes it after
        /// construction.
        /// </summary>
        private readonly List<FoundDtmDeviceTypeInfo> _infos;

        internal Fdt12xFoundDtmDeviceTypesEventArgs(FoundDtmDeviceTypeInfo[] infos)
        {
            // A null array gives an empty list, so the property returns an empty array rather than
            // null. A non-null array is copied, so later writes to the caller's array do not show
            // through.
            _infos = infos != null ? new List<FoundDtmDeviceTypeInfo>(infos) : new List<FoundDtmDeviceTypeInfo>();
        }

        [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId = "Infos",
            Justification =
                "Unfortunately, this is some published API that was originally written in .NET 1.1. It cannot be changed anymore without breaking the API.")]
        [SuppressMessage("Microsoft.Performance", "CA1819:PropertiesShouldNotReturnArrays",
            Justification =
                "Unfortunately, this is some published API that was originally written in .NET 1.1. It cannot be changed anymore without breaking the API.")]
        [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId = "Dtm",
            Justification =
                "Unfortunately, this is some published API that was originally written in .NET 1.1. It cannot be changed anymore without breaking the API.")]
        public FoundDtmDeviceTypeInfo[] FoundDtmDeviceTypeInfos
        {
            // Each call allocates a new array from the list, so two reads return different array
            // instances with the same elements.
            get { return _infos.ToArray(); }
        }
    }
}
