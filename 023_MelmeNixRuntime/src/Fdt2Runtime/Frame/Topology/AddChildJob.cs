using Fdt;
using Fdt.Communication;
using MelmeNix.Runtime;
using System;

namespace MelmeNix.DtmRuntime.Fdt2.Frame.Topology
{
    /// <summary>A job to add a child DTM as specified by the given channel to the tree.</summary>
    internal class AddChildJob : AsynchronousDtmJob
    {
        #region Fields

        /// <summary>
        /// An empty predecessor becomes an empty string, which places the new child first.
        /// </summary>
        private readonly string              _predecessorDtmId;
        private ITypeInfoProvider            _typeInfoProvider;
        private ChannelReference             _channelReference;
        private Guid                         _result;

        #endregion

        #region Ctor

        public AddChildJob(IBaseAspects baseAspects, ITypeInfoProvider typeInfoProvider, ChannelReference channelReference, System.Guid predecessorDtmId) : base(baseAspects)
        {
            _typeInfoProvider = typeInfoProvider;
            _channelReference = channelReference;
             // predecessorDtmId may be guid.Empty that means it shall be set as first child
            _predecessorDtmId = predecessorDtmId == Guid.Empty ? string.Empty : GuidConverter.GuidToString(predecessorDtmId);
        }

        #endregion

        #region Job

        // AddChildJob
        protected override void ExecuteImpl()
        {
            // The DTM is created in the project list before it is linked into the topology.
            IDTMListItem dtmListItem = FrameProject.DTMs.AddDtm(_typeInfoProvider);

            string parentDtmId = GuidConverter.GuidToString(_channelReference.DtmSystemTag);

            try
            {
                FrameProject.Topology.AddDTM(dtmListItem.DTMID, parentDtmId, _channelReference.ChannelId, _predecessorDtmId, true);
            }
            catch
            {
                // If linking fails, the newly created DTM is removed again so no orphan entry
                // stays, and the original exception is rethrown.
                FrameProject.DTMs.RemoveDTM(dtmListItem.DTMID, true);
                throw;
            }

            // result is a new dtm Id
            _result = GuidConverter.StringToGuid(dtmListItem.DTMID);
        }

        protected override object GetResultImpl()
        {
            // returns new dtm id
            return _result;
        }

        protected override void CleanupImpl()
        {
            base.CleanupImpl();

            // The references are dropped after the base cleanup runs.
            _typeInfoProvider = null;
            _channelReference = null;
        }

        #endregion
    }
}
