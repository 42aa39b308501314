using System;
using System.Diagnostics.CodeAnalysis;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Dtm.AccessControl;
using Fdt.Dtm.Channels;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.Functions;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Dtm.ProcessImage;
using Fdt.Dtm.Ui;
using Fdt.Frame;
using Fdt.Frame.Storage;
using Fdt.Frame.Ui;

namespace Fdt.InteractionManagement.Interactors
{
    /// <summary>
    /// Maps each supported interface type to its wrapper. The suppressions accept the size and
    /// coupling of this single long chain of type checks.
    /// </summary>
    [SuppressMessage("Microsoft.Maintainability", "CA1506:AvoidExcessiveClassCoupling")]
    // CA1505:AvoidUnmaintainableCode
    // This method is mostly only a switch statement
    [SuppressMessage("Microsoft.Maintainability", "CA1505:AvoidUnmaintainableCode")]
    static internal class InteractorFactory
    {
        /// <exception cref="ArgumentException">
        ///     desired interface is not available
        /// </exception>
        [SuppressMessage("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity")]
        [SuppressMessage("Microsoft.Maintainability", "CA1505:AvoidUnmantainableCode")]
        [SuppressMessage("Microsoft.Maintainability", "CA1506:AvoidExcessiveClassCoupling")]
        [SuppressMessage("Microsoft.Reliability", "CA2000:DisposeObjectsBeforeLosingScope")]
        static public InteractorBase CreateInteractor(object actualObject, Type fdtInterface, IInfrastructureService infrastructureService, InteractorBase parent)
        {
#pragma warning disable 168
            // Matching uses exact Type equality, not assignability, so a derived interface type or
            // a concrete class passed as fdtInterface matches no branch and ends in the
            // ArgumentException.
            if (typeof(IApplicationSpecificActions) == fdtInterface)
            {
                ApplicationSpecificActionsInteractor cs = new ApplicationSpecificActionsInteractor();
                // Initialize casts actualObject to the requested interface. An object that does
                // not implement it throws InvalidCastException here, not the ArgumentException
                // below. A null actualObject passes the cast.
                cs.Initialize((IApplicationSpecificActions)actualObject, infrastructureService, parent);
                // The new interactor is returned to the caller, who then owns it. This is why the
                // dispose-before-losing-scope warning is suppressed.
                return cs;
            }

            if (typeof(IAuditTrail) == fdtInterface)
            {
                AuditTrailInteractor cs = new AuditTrailInteractor();
                cs.Initialize((IAuditTrail)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IChannels) == fdtInterface)
            {
                ChannelsInteractor cs = new ChannelsInteractor();
                cs.Initialize((IChannels)actualObject, infrastructureService, parent);
                return cs;
            }

            // Fully qualified, presumably to keep the name unambiguous among the many imported
            // namespaces. Keep the qualification when editing.
            if (typeof(Fdt.Dtm.IChildDtmEvents) == fdtInterface)
            {
                ChildDtmEventsInteractor cs = new ChildDtmEventsInteractor();
                cs.Initialize((Fdt.Dtm.IChildDtmEvents)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(ICommandFunction) == fdtInterface)
            {
                CommandFunctionInteractor cs = new CommandFunctionInteractor();
                cs.Initialize((ICommandFunction)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(ICommunicationChannel) == fdtInterface)
            {
                CommunicationChannelInteractor cs = new CommunicationChannelInteractor();
                cs.Initialize((ICommunicationChannel)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(ICommunicationChannelProxy) == fdtInterface)
            {
                CommunicationChannelProxyInteractor cs = new CommunicationChannelProxyInteractor();
                cs.Initialize((ICommunicationChannelProxy)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(ICommunication) == fdtInterface)
            {
                CommunicationInteractor cs = new CommunicationInteractor();
                cs.Initialize((ICommunication)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IComparison) == fdtInterface)
            {
                ComparisonInteractor cs = new ComparisonInteractor();
                cs.Initialize((IComparison)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IDataset) == fdtInterface)
            {
                DatasetInteractor cs = new DatasetInteractor();
                cs.Initialize((IDataset)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IDataSubsetDictionary) == fdtInterface)
            {
                DataSubsetDictionaryInteractor cs = new DataSubsetDictionaryInteractor();
                cs.Initialize((IDataSubsetDictionary)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IDataSubset) == fdtInterface)
            {
                DataSubsetInteractor cs = new DataSubsetInteractor();
                cs.Initialize((IDataSubset)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IDeviceCustomConfiguration) == fdtInterface)
            {
                DeviceCustomConfigurationInteractor cs = new DeviceCustomConfigurationInteractor();
                cs.Initialize((IDeviceCustomConfiguration)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IDeviceData) == fdtInterface)
            {
                DeviceDataInteractor cs = new DeviceDataInteractor();
                cs.Initialize((IDeviceData)actualObject, infrastructureService, parent);
                return cs;
            }

            // Written fully qualified, like IChildDtmEvents, so this branch matches only
            // Fdt.Dtm.IDtm.
            if (typeof(Fdt.Dtm.IDtm) == fdtInterface)
            {
                DtmInteractor cs = new DtmInteractor();
                cs.Initialize((Fdt.Dtm.IDtm)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IDtmInfoBuilder) == fdtInterface)
            {
                DtmInfoBuilderInteractor cs = new DtmInfoBuilderInteractor();
                cs.Initialize((IDtmInfoBuilder)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IDtmInformation) == fdtInterface)
            {
                DtmInformationInteractor cs = new DtmInformationInteractor();
                cs.Initialize((IDtmInformation)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IDtmMessaging) == fdtInterface)
            {
                DtmMessagingInteractor cs = new DtmMessagingInteractor();
                cs.Initialize((IDtmMessaging)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IDtmProxy) == fdtInterface)
            {
                DtmProxyInteractor cs = new DtmProxyInteractor();
                cs.Initialize((IDtmProxy)actualObject, infrastructureService, parent);
                return cs;
            }

            // IDtmProxyRoleAccess and IDtmRoleAccess map to different wrappers. The proxy variant
            // lacks the Functions and CommandFunction members.
            if (typeof(IDtmProxyRoleAccess) == fdtInterface)
            {
                DtmProxyRoleAccessInteractor cs = new DtmProxyRoleAccessInteractor();
                cs.Initialize((IDtmProxyRoleAccess)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IDtmRoleAccess) == fdtInterface)
            {
                DtmRoleAccessInteractor cs = new DtmRoleAccessInteractor();
                cs.Initialize((IDtmRoleAccess)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IDtmUiMessaging) == fdtInterface)
            {
                DtmUiMessagingInteractor cs = new DtmUiMessagingInteractor();
                cs.Initialize((IDtmUiMessaging)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IFrame) == fdtInterface)
            {
                FrameInteractor cs = new FrameInteractor();
                cs.Initialize((IFrame)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IFrameUi) == fdtInterface)
            {
                return CreateFrameUiInteractor(actualObject, infrastructureService, parent);
            }

            if (typeof(IFunction) == fdtInterface)
            {
                FunctionInteractor cs = new FunctionInteractor();
                cs.Initialize((IFunction)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IHardwareInformation) == fdtInterface)
            {
                HardwareInformationInteractor cs = new HardwareInformationInteractor();
                cs.Initialize((IHardwareInformation)actualObject, infrastructureService, parent);
                return cs;
            }

            // Returns a wrapper with no members beyond the base class, kept so this interface can
            // still be requested without an exception.
            if (typeof(IInstanceCustomConfiguration) == fdtInterface)
            {
                InstanceCustomConfigurationInteractor cs = new InstanceCustomConfigurationInteractor();
                cs.Initialize((IInstanceCustomConfiguration)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IInstanceData) == fdtInterface)
            {
                InstanceDataInteractor cs = new InstanceDataInteractor();
                cs.Initialize((IInstanceData)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(INetworkData) == fdtInterface)
            {
                NetworkDataInteractor cs = new NetworkDataInteractor();
                cs.Initialize((INetworkData)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(INetworkInfoValidation) == fdtInterface)
            {
                NetworkInfoValidationInteractor cs = new NetworkInfoValidationInteractor();
                cs.Initialize((INetworkInfoValidation)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IOnlineOperation) == fdtInterface)
            {
                OnlineOperationInteractor cs = new OnlineOperationInteractor();
                cs.Initialize((IOnlineOperation)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IPhysicalTopology) == fdtInterface)
            {
                PhysicalTopologyInteractor cs = new PhysicalTopologyInteractor();
                cs.Initialize((IPhysicalTopology)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IPorts) == fdtInterface)
            {
                PortsInteractor cs = new PortsInteractor();
                cs.Initialize((IPorts)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IProcessData) == fdtInterface)
            {
                ProcessDataInteractor cs = new ProcessDataInteractor();
                cs.Initialize((IProcessData)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IProcessImage) == fdtInterface)
            {
                ProcessImageInteractor cs = new ProcessImageInteractor();
                cs.Initialize((IProcessImage)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IProcessImageValidation) == fdtInterface)
            {
                ProcessImageValidationInteractor cs = new ProcessImageValidationInteractor();
                cs.Initialize((IProcessImageValidation)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IProgressUi) == fdtInterface)
            {
                ProgressUiInteractor cs = new ProgressUiInteractor();
                cs.Initialize((IProgressUi)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IReporting) == fdtInterface)
            {
                ReportingInteractor cs = new ReportingInteractor();
                cs.Initialize((IReporting)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IScanning) == fdtInterface)
            {
                ScanningInteractor cs = new ScanningInteractor();
                cs.Initialize((IScanning)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IStandardActions) == fdtInterface)
            {
                StandardActionsInteractor cs = new StandardActionsInteractor();
                cs.Initialize((IStandardActions)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IStaticFunction) == fdtInterface)
            {
                StaticFunctionInteractor cs = new StaticFunctionInteractor();
                cs.Initialize((IStaticFunction)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(IStaticFunctionInformation) == fdtInterface)
            {
                StaticFunctionInformationInteractor cs = new StaticFunctionInformationInteractor();
                cs.Initialize((IStaticFunctionInformation)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(ISubscription) == fdtInterface)
            {
                SubscriptionInteractor cs = new SubscriptionInteractor();
                cs.Initialize((ISubscription)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(ISubTopology) == fdtInterface)
            {
                SubTopologyInteractor cs = new SubTopologyInteractor();
                cs.Initialize((ISubTopology)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(ITopology) == fdtInterface)
            {
                TopologyInteractor cs = new TopologyInteractor();
                cs.Initialize((ITopology)actualObject, infrastructureService, parent);
                return cs;
            }

            if (typeof(ITrace) == fdtInterface)
            {
                TraceInteractor cs = new TraceInteractor();
                cs.Initialize((ITrace)actualObject, infrastructureService, parent);
                return cs;
            }

            // Reached for any type without a branch, including a null fdtInterface, since no
            // typeof comparison equals null. Adding a wrapper requires adding a branch above this
            // line.
            throw new ArgumentException(InteractionManagerResource.ArgumentExceptionInteractorForRequestedInterfaceNotAvailable, "fdtInterface");
#pragma warning restore 168
        }

        /// <summary>
        /// The frame UI interactor uses the WPF message box types; it is made apart, so the other
        /// interactors also load where WPF is missing (Mono).
        /// </summary>
        private static InteractorBase CreateFrameUiInteractor(object actualObject, IInfrastructureService infrastructureService, InteractorBase parent)
        {
            FrameUiInteractor cs = new FrameUiInteractor();
            cs.Initialize((IFrameUi)actualObject, infrastructureService, parent);
            return cs;
        }
    }
}
