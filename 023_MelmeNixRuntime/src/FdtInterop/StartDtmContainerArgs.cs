/*
 * Bundles the inputs for starting a DTM container: the required DTM data plus flags and an
 * optional mapping of child topology nodes.
 */
namespace MelmeNix.Runtime.FdtInterop
{
    using System;
    using System.Collections.Generic;
    using Data;
    using Fdt.Frame;

    internal class StartDtmContainerArgs
    {
        public IDtmData DtmData;

        public bool IsLoadedFromDatabase;

        public bool IsCloned;

        public Dictionary<TopologyNode, TopologyNode> ChildIdMapping;

        public bool IsGettingParentForChild;

        /// <summary>
        /// Only dtmData is checked; the flags default to false and ChildIdMapping may stay null, so
        /// readers must handle a missing mapping. Fields stay public and writable after
        /// construction.
        /// </summary>
        public StartDtmContainerArgs(IDtmData dtmData, bool isLoadedFromDatabase, bool isCloned = false, Dictionary<TopologyNode, TopologyNode> childIdMapping = null, bool isGettingParentForChild = false)
        {
            if (dtmData == null)
            {
                throw new ArgumentNullException("dtmData");
            }

            DtmData = dtmData;
            IsLoadedFromDatabase = isLoadedFromDatabase;
            IsCloned = isCloned;
            ChildIdMapping = childIdMapping;
            IsGettingParentForChild = isGettingParentForChild;
        }
    }
}
