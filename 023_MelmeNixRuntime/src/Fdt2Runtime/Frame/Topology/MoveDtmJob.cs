using Fdt.Communication;
using System;
using MelmeNix.Runtime.ComponentImplementation.Project;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using Fdt.Frame;
using Fdt;
using Fdt.Dtm;
using MelmeNix.Runtime.ComponentImplementation.IO;


namespace MelmeNix.Runtime.Fdt2Runtime.Frame.Topology
{
    /// <summary>
    /// Represents a job to move a DTM within the topology.
    /// </summary>
    internal class MoveDtmJob : AsynchronousDtmJob
    {
        #region Fields

        private readonly Guid _dtmSystemTag;
        private readonly ChannelReference _sourceChannelReference;
        private readonly ChannelReference _destinationChannelReference;
        /// <summary>
        /// Stored as a string because ITopology.MoveDTM takes string ids. An empty string means
        /// there is no predecessor.
        /// </summary>
        private readonly string _newPredecessorDtmId;

        #endregion

        #region Con- / Destructor

        /// <summary>
        /// Initializes a new instance of the <see cref="MoveDtmJob"/> class.
        /// </summary>
        /// <param name="baseAspects">The base aspects.</param>
        /// <param name="dtmSystemTag">The system tag of the DTM instance to move within the topology.</param>
        /// <param name="sourceChannel">The source channel of the DTM instance to move within the topology.</param>
        /// <param name="destinationChannel">The destination channel of the DTM instance to move within the topology.</param>
        /// <param name="newPredecessorDtmId">The new predecessor system tag.</param>
        public MoveDtmJob(
            BaseAspects baseAspects,
            Guid dtmSystemTag,
            ChannelReference sourceChannel,
            ChannelReference destinationChannel,
            Guid newPredecessorDtmId) : base(baseAspects)
        {
            _dtmSystemTag = dtmSystemTag;
            _sourceChannelReference = sourceChannel;
            _destinationChannelReference = destinationChannel;
            // Guid.Empty stands for "no predecessor" and becomes string.Empty, not the formatted
            // empty guid. AddChildJob and RepositionChildJob apply the same rule.
            _newPredecessorDtmId = newPredecessorDtmId == Guid.Empty
                                       ? string.Empty
                                       : GuidConverter.GuidToString(newPredecessorDtmId);
        }

        #endregion

        #region Overrides

        /// <summary>
        /// <see cref="AsynchronousDtmJob.ExecuteImpl"/>
        /// </summary>
        protected override void ExecuteImpl()
        {
            // The old and new parents are the DTMs that own the source and destination channels.
            // Only the destination channel id is passed, so the topology looks up the source
            // channel itself.
            var oldParentId = GuidConverter.GuidToString(_sourceChannelReference.DtmSystemTag);
            var newParentId = GuidConverter.GuidToString(_destinationChannelReference.DtmSystemTag);
            var programTypeId = GuidConverter.GuidToString(_dtmSystemTag);
            ITopology topology = FrameProject.Topology;
            topology.MoveDTM(
                programTypeId,
                oldParentId,
                newParentId,
                _destinationChannelReference.ChannelId,
                _newPredecessorDtmId,
                true);
        }

        /// <summary>
        /// <see cref="AsynchronousDtmJob.GetResultImpl"/>
        /// </summary>
        protected override object GetResultImpl()
        {
            return null;
        }

        #endregion
    }
}
