using System;
using Fdt.Communication;
using System.Linq;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Resources;
using Fdt.Dtm;
using Fdt;
using Fdt.Frame;
using MelmeNix.Runtime.ComponentImplementation.IO;


namespace MelmeNix.Runtime.Fdt2Runtime.Frame.Topology
{
    /// <summary>
    /// Represents a job to remove a child within the topology.
    /// </summary>
    internal class RemoveChildJob : AsynchronousDtmJob
    {
        #region Fields

        private readonly Guid _childSystemTag;
        private readonly ChannelReference _channelReference;

        #endregion

        #region Con- / Destructor

        /// <summary>
        /// Initializes a new instance of the <see cref="RemoveChildJob"/> class.
        /// </summary>
        /// <param name="baseAspects">The base aspects.</param>
        /// <param name="childSystemTag">The system tag of the child to be removed.</param>
        /// <param name="channelReference">The source channel reference.</param>
        public RemoveChildJob(BaseAspects baseAspects, Guid childSystemTag, ChannelReference channelReference)
            : base(baseAspects)
        {
            _channelReference = channelReference;
            _childSystemTag = childSystemTag;
        }

        #endregion

        #region Overrides

        /// <summary>
        /// <see cref="AsynchronousDtmJob.ExecuteImpl"/>
        /// </summary>
        protected override void ExecuteImpl()
        {
            string gatewayTypeId = GuidConverter.GuidToString(_channelReference.DtmSystemTag);
            string programTypeId = GuidConverter.GuidToString(_childSystemTag);
            ITopology topology = FrameProject.Topology;
            IDTMList list = FrameProject.DTMs;

            // A DTM that still has children cannot be removed. This check runs before anything
            // changes, so a refused removal leaves the topology and the DTM list untouched.
            if (topology.AllNodes[programTypeId].ChildNodes.Any())
            {
                string errorMsg = RuntimeFrameResources.FdtOperationFailedExceptionSubTopologyExists;
                LogEvent(LogEventTypeEnum.warning, errorMsg);

                throw new FdtOperationFailedException(errorMsg);
            }            

            // The DTM is taken out of the topology first and only then out of the DTM list. Any
            // other DTM list lookup of this id made after this point will fail.
            topology.RemoveDTM(programTypeId, gatewayTypeId, true);
            list.RemoveDTM(programTypeId, false);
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
