using System;
using System.Collections.Generic;
using Fdt.Frame;
using MelmeNix.DtmRuntime.Data;

namespace MelmeNix.DtmRuntime
{
    /// <summary>
    /// What a DTM container needs to start: its data and how it came to be (loaded, cloned, as a parent).
    /// </summary>
    public class StartDtmContainerArgs
    {
        public IDtmData DtmData;

        public bool IsLoadedFromDatabase;

        public bool IsCloned;

        public Dictionary<TopologyNode, TopologyNode> ChildIdMapping;

        public bool IsGettingParentForChild;

        /// <summary>
        /// Only the DTM data is required; the clone mapping may stay null when the DTM is not cloned.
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
