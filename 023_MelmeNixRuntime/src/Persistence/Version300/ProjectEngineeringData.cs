/*
 * Reads a project's cached engineering data from a formatter stream into a sorted list of device
 * icons and a list of root node identifiers. Writing is rejected. The stream holds versioned
 * sections in a fixed order: an overall version, then (from version 2) a nested version and the
 * icon list, and last a topology version followed by the root names. A failed version check throws
 * EngineeringDataReadException immediately, so properties read in earlier sections stay assigned.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Globalization;
using System.IO;
using System.Runtime.Serialization;

using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.Persistence.Version300
{
    internal sealed class ProjectEngineeringData : EngineeringDataBase
    {
        #region c'tor
        /// <summary>
        /// Empty collections here mean a stream below version 2, which never assigns DeviceIcons,
        /// still leaves a non-null list.
        /// </summary>
        public ProjectEngineeringData()
        {
            RootNodes = new List<string>();
            DeviceIcons = new SortedList();
        }
        #endregion

        #region public properties
        public SortedList DeviceIcons { get; private set; }
        public IList<string> RootNodes { get; private set; }
        #endregion

        #region methods overridden from EngineeringDataBase
        protected override void Serialize(IFormatter formatter, Stream stream)
        {
            // Because this always throws, calling the public Serialize() on this type fails.
            throw new InvalidOperationException("Only Deserialize is supported.");
        }

        protected override void Deserialize(IFormatter formatter, Stream stream)
        {
            int version = (int)formatter.Deserialize(stream);
            const int highestSupportedVersion = 2;
            // Any value up to 2 passes, and version 1 skips the icon section entirely. A value of
            // 3 fails with a message formatted from 2 and 3.
            if (version > highestSupportedVersion)
            {
                string message = string.Format(System.Globalization.CultureInfo.InvariantCulture, 
                    PersistenceResources.WrongProjectEngineeringVersion, highestSupportedVersion, version);
                throw new EngineeringDataReadException(null, message);
            }

            if(version >= 2)
            {
                version = (int)formatter.Deserialize(stream);
                const int highestSupportedDTMEngineeringVersion = 1;
                // Unlike the overall version, this nested version must equal exactly 1.
                if (version != highestSupportedDTMEngineeringVersion)
                {
                    string message = string.Format(CultureInfo.InvariantCulture,
                        PersistenceResources.WrongDTMEngineeringVersion, highestSupportedDTMEngineeringVersion, version);
                    throw new EngineeringDataReadException(null, message);
                }

                // The selector is saved before the icon list is read and reassigned afterwards, so
                // later reads use the selector that was in effect beforehand.
                ISurrogateSelector currentSurrogate = formatter.SurrogateSelector;
                DeviceIcons = (SortedList)formatter.Deserialize(stream);
                formatter.SurrogateSelector = currentSurrogate;
            }

            version = (int)formatter.Deserialize(stream);
            const int highestSupportedTopologyVersion = 1;
            // The topology section is read for every accepted overall version and must be exactly
            // version 1.
            if (version != highestSupportedTopologyVersion)
            {
                string message = string.Format(CultureInfo.InvariantCulture,
                    PersistenceResources.WrongTopologyVersion, highestSupportedTopologyVersion, version);
                throw new EngineeringDataReadException(null, message);
            }
            StringCollection roots = (StringCollection)formatter.Deserialize(stream);
            // A fresh List replaces the constructor's list, and the StringCollection entries are
            // copied into it in stream order.
            RootNodes = new List<string>();
            foreach (string root in roots)
            {
                RootNodes.Add(root);
            }
        }
        #endregion
    }
}
