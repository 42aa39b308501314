/*
 * Adds a new child DTM instance under a channel of a gateway DTM and yields the new instance's
 * system tag as the job result. FrameTopology.BeginAddChild looks up the type info provider in the
 * catalog and queues this job on the callback queue, and FrameTopology.EndAddChild casts the
 * queued result to a Guid. ExecuteImpl branches on the provider's FDT version. An FDT 2.x type is
 * loaded if needed and resolved to concrete type details, while any other type is added directly.
 * In both branches the DTM list gets a pre-instance entry for the new tag before the topology node
 * with that same tag is added.
 */
using System;
using MelmeNix.Runtime.Fdt2Runtime.Project;
using MelmeNix.Runtime.Fdt1Runtime.Project;
using MelmeNix.Runtime.ComponentImplementation.IO;
using MelmeNix.Runtime.ComponentImplementation.Project;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt;
using Fdt.Frame;


namespace MelmeNix.DtmRuntime.Fdt2.Frame.Topology
{
    /// <summary>
    /// Represents a job to add child DTM.
    /// </summary>
    internal class AddChildJob : AsynchronousDtmJob
    {
        #region Fields

        private readonly TypeInfoProvider _typeInfoProvider;
        private readonly ChannelReference _destinationChannel;
        private readonly Guid _dtmSystemTagOfNewPredecessor;

        /// <summary>
        /// Set only where a DTM is actually added. In the FDT 2.x branch it is not assigned when no
        /// type details are found, so EndAddChild then returns the unassigned default.
        /// </summary>
        private Guid _resultValue;
        #endregion

        #region Con- / Destructor

        /// <summary>
        /// Initializes a new instance of the <see cref="AddChildJob"/> class.
        /// </summary>
        /// <param name="baseAspects">The base aspects.</param>
        /// <param name="typeInfoProvider">The type info to be added.</param>
        /// <param name="destinationChannel">The destination channel.</param>
        /// <param name="dtmSystemTagOfNewPredecessor">The DTM system tag of the new predecessor.</param>
        public AddChildJob(
            BaseAspects baseAspects,
            TypeInfoProvider typeInfoProvider,
            ChannelReference destinationChannel,
            Guid dtmSystemTagOfNewPredecessor) : base(baseAspects)
        {
            _typeInfoProvider = typeInfoProvider;
            _destinationChannel = destinationChannel;
            _dtmSystemTagOfNewPredecessor = dtmSystemTagOfNewPredecessor;
        }

        #endregion

        #region Overrides

        /// <summary>
        /// <see cref="AsynchronousDtmJob.ExecuteImpl"/>
        /// </summary>
        protected override void ExecuteImpl()
        {
            // The tag of the DTM that owns the destination channel, in the string form the
            // topology uses as the parent id.
            var gatewayTypeId = GuidConverter.GuidToString(_destinationChannel.DtmSystemTag);
            // When no predecessor is given, an empty string is passed on instead of a converted
            // tag. Any other predecessor tag is passed as its GuidConverter string.
            string predecessor = _dtmSystemTagOfNewPredecessor == Guid.Empty
                                     ? string.Empty
                                     : GuidConverter.GuidToString(_dtmSystemTagOfNewPredecessor);
            
            if (_typeInfoProvider.SupportedFDTVersion.IsFdt2X)
            {
                var frameProject = FrameProject;
                Fdt2TypeInfoProvider fdt2TypeInfoProvider = _typeInfoProvider as Fdt2TypeInfoProvider;
                // A provider that is not yet available is loaded with the owner DTM's tag and the
                // project topology before its type details are read.
                if (fdt2TypeInfoProvider != null && !fdt2TypeInfoProvider.IsAvailable)
                {
                    fdt2TypeInfoProvider.Load(OwnerDtmSystemTag, frameProject.Topology);
                }

                Fdt2TypeDetails typeDetails = fdt2TypeInfoProvider.GetCurrentTypeInfo(frameProject) as Fdt2TypeDetails;

                if (typeDetails != null)
                {
                    // A fresh tag is created on every call, so adding the same type twice gives
                    // two distinct instances.
                    Guid systemTag = Guid.NewGuid();
                    string systemTagAsString = GuidConverter.GuidToString(systemTag);

                    fdt2TypeInfoProvider.AssociateWithDTMInstance(systemTagAsString);

                    // The provider is tied to the new instance, and the DTM list gets an entry in
                    // the ToBeInstantiated state before the topology refers to that tag.
                    frameProject.DTMs.AddPreDtmInstance(
                        systemTagAsString,
                        fdt2TypeInfoProvider,
                        null,
                        DtmLifeTimeState.ToBeInstantiated);

                    // The node is added with the FDT 2 type's ID as its type id, the gateway tag
                    // as its parent and the destination channel id.
                    frameProject.Topology.AddDTM(
                        typeDetails.FDT2CompliantType.ID, gatewayTypeId,
                        _destinationChannel.ChannelId, systemTagAsString, predecessor, true);

                    _resultValue = systemTag;
                }
            }
            else
            {
                // Any provider that is not FDT 2.x is cast to Fdt1TypeInfoProvider. Its
                // DtmIdentifier then serves as the type id for AddDTM.
                Fdt1TypeInfoProvider fdt1TypeInfoProvider = (Fdt1TypeInfoProvider)_typeInfoProvider;

                Guid systemTag = Guid.NewGuid();
                string systemTagAsString = GuidConverter.GuidToString(systemTag);

                FrameProject.DTMs.AddPreDtmInstance(systemTagAsString, fdt1TypeInfoProvider);
                FrameProject.Topology.AddDTM(
                    fdt1TypeInfoProvider.DtmIdentifier, gatewayTypeId,
                    _destinationChannel.ChannelId, systemTagAsString, predecessor, true);
                
                _resultValue = systemTag;
            }
        }

        /// <summary>
        /// <see cref="AsynchronousDtmJob.GetResultImpl"/>
        /// </summary>
        protected override object GetResultImpl()
        {
            return _resultValue;
        }
        #endregion
    }
}
