/*
 * Adds a new DTM to the frame project and links it into the topology at a channel, yielding the
 * new DTM's id as a Guid. ExecuteImpl adds the DTM first, then the topology entry, and removes the
 * DTM again if the second step fails. GetResultImpl returns the stored id, and CleanupImpl
 * releases the provider and channel references.
 */
using Fdt.Communication;
using MelmeNix.Runtime;
using System;

namespace MelmeNix.DtmRuntime.Fdt3.Frame.Topology
{
    internal class AddChildJob : AsynchronousDtmJob
    {
        private readonly string m_ParentDtmId;
        private ITypeInfoProvider m_TypeInfoProvider;
        private ChannelReference m_ChildDtmChannelReference;
        private Guid m_ChildDTMID;

        public AddChildJob(IBaseAspects _baseAspects, ITypeInfoProvider _typeInfoProvider, ChannelReference _childDtmChannelReference, Guid _parentDtmId)
            : base(_baseAspects)
        {
            m_TypeInfoProvider = _typeInfoProvider;
            m_ChildDtmChannelReference = _childDtmChannelReference;

            // Guid.Empty maps to an empty string instead of its formatted form.
            if (_parentDtmId == Guid.Empty)
            {
                m_ParentDtmId = string.Empty;
            }
            else
            {
                m_ParentDtmId = _parentDtmId.GuidToString();
            }
        }

        protected override void ExecuteImpl()
        {
            IDTMListItem dtmItem = FrameProject.DTMs.AddDtm(m_TypeInfoProvider);

            var parentDtmId = m_ChildDtmChannelReference.DtmSystemTag.GuidToString();

            try
            {
                FrameProject.Topology.AddDTM(dtmItem.DTMID, parentDtmId, m_ChildDtmChannelReference.ChannelId, m_ParentDtmId, true);
            }
            catch
            {
                // Removing the DTM undoes the first step before the exception is rethrown.
                FrameProject.DTMs.RemoveDTM(dtmItem.DTMID, true);
                throw;
            }

            // Reached only on success, so a failed run leaves the result as Guid.Empty.
            m_ChildDTMID = dtmItem.DTMID.StringToGuid();
        }

        protected override object GetResultImpl()
        {
            return m_ChildDTMID;
        }

        protected override void CleanupImpl()
        {
            base.CleanupImpl();
            m_TypeInfoProvider = null;
            m_ChildDtmChannelReference = null;
        }
    }
}
