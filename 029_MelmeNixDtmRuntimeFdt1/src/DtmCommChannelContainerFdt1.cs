/*
 * Wraps one communication channel of a parent FDT 1.x DTM container and hands identity, GUI label
 * and logging on to that parent. The constructor finds the channel's IFdtCommunication in the
 * parent DTM object's channel collection by id and passes it to the base class. Only after that
 * does it register itself in the parent's client references, and disposing removes that
 * registration before the base cleanup runs. Protocol validation compares protocols only when the
 * parent is FDT 1.2 and the primary DTM is 1.2.1 or later; in every other case it accepts the
 * primary.
 */
using System;
using System.Globalization;
using System.Linq;
using Ralronex.Fdt100;
using MelmeNix.Runtime.Utilities;
using MelmeNix.DtmRuntime.Fdt1.Resources;

namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>
    /// Communication channel container using FDT 1.1.
    /// </summary>
    internal class DtmCommChannelContainerFdt1 : CommChannelContainerFdt1
    {
        private IDtmContainerFdt1 _parentDtmContainer;
        private ReferenceHolder _parentDtmReference;

        public DtmCommChannelContainerFdt1(
                MelmeNix.Runtime.IBaseAspects aspects,
                IDtmContainerFdt1 parentDtmContainer,
                string channelID)
            : base(aspects, channelID)
        {
            _parentDtmContainer = parentDtmContainer;

            // The parent must already be stored at this point, because GetFdtCommunication reads
            // the parent's DTM object.
            IFdtCommunication fdtCommunication = GetFdtCommunication(channelID);
            InitializeCommunicationChannel(fdtCommunication);

            // If channel initialization throws, the constructor ends before this line, so a
            // channel that failed never registers in the parent's client references.
            _parentDtmReference = new ReferenceHolder(parentDtmContainer.ClientReferences, this, "DtmCommChannelContainerFdt1");
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // The event is logged before the parent is cleared, because LogChannelEvent
                // forwards to _parentDtmContainer and would fail once that field is null.
                string message = string.Format(CultureInfo.InvariantCulture, CommChannelContainerResources.CommChannelContainer005, ChannelId);
                LogChannelEvent(MelmeNix.Runtime.LogEventTypeEnum.Info, message);

                _parentDtmContainer = null;
                if (_parentDtmReference != null)
                {
                    _parentDtmReference.Dispose();
                }
            }

            base.Dispose(disposing);
        }

        /// <summary>The communication interface of the parent DTM's channel with the given id.</summary>
        private IFdtCommunication GetFdtCommunication(string channelId)
        {
            object index = channelId;
            // The id is boxed into an object because get_Item takes its key by ref object. The
            // returned channel is then cast to IFdtCommunication, and the cast throws if the
            // channel does not implement it.
            return (IFdtCommunication)((IDtmChannel)_parentDtmContainer.Fdt12XDtmObject).GetChannels().get_Item(ref index);
        }

        protected override string GetDtmId()
        {
            return _parentDtmContainer.DtmId;
        }

        protected override string GetDtmSystemGuiLabel()
        {
            return _parentDtmContainer.SystemGuiLabel;
        }

        protected override bool ValidatePrimaryProtocol(Guid primaryDtmDeviceProtocolId)
        {
            // Parents that do not report FDT 1.2 skip the check and accept any primary protocol.
            if (_parentDtmContainer.DtmDeviceTypeInfo.SupportedFDTVersion != MelmeNix.Runtime.FDTVersion.FdtVersion12)
            {
                return true;
            }

            var primaryDtmTypeInfo = IocContainer
                                        .Resolve<IDtmRuntimeDtmList>(true)[primaryDtmDeviceProtocolId]
                                        .DTMTypeInfo;

            // A primary DTM older than FDT 1.2.1 is also accepted without comparing protocols.
            if (primaryDtmTypeInfo.SupportedFDTVersion < MelmeNix.Runtime.FDTVersion.FdtVersion121)
            {
                return true;
            }

            // The result is true when the supported and required protocol lists share at least one
            // entry.
            var bValidateResult = SupportedProtocols.Intersect(primaryDtmTypeInfo.RequiredProtocols).Any();
            // When the HART interoperability flag is set, a failed intersection gets a second
            // chance through HartOperations.IsMatch.
            if (MelmeNix.DtmRuntime.BaseAspects.HartBasicAndFskInteroperabilityEnabled && !bValidateResult)
            {
                // NOTE: This code block is a patch to the HART Basic FSK feature.
                bValidateResult = MelmeNix.Runtime.Utilities.HartOperations.IsMatch(SupportedProtocols, primaryDtmTypeInfo.RequiredProtocols);
            }

            if (!bValidateResult)
            {
                LogChannelEvent(MelmeNix.Runtime.LogEventTypeEnum.Info, TopologyResources.Topology003);
            }

            return bValidateResult;
        }

        protected override void LogChannelEvent(MelmeNix.Runtime.LogEventTypeEnum logEventType, string message, params object[] parmList)
        {
            _parentDtmContainer.LogDtmEvent(logEventType, message, parmList);
        }
    }
}
