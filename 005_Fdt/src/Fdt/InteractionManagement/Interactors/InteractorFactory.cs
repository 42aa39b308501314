/*
 * Maps an FDT interface type to a newly created interactor that wraps an object exposing that
 * interface. CreateInteractor compares the requested Type for exact equality against each
 * supported interface in turn. On a match it constructs the matching interactor, calls Initialize
 * with the object cast to that interface, the infrastructure service and the parent, and returns
 * it. Because equality is exact, branch order never changes the outcome, and a type derived from a
 * listed interface matches nothing. IFrameUi is the one branch that hands creation to a separate
 * method.
 */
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
    /// These attributes only silence code-analysis rules and have no runtime effect. The coupling
    /// comes from this class naming every interactor type and interface below.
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
            // To support a new interface, add a branch of this form; without one, requests for it
            // end in the ArgumentException below. Each branch pairs an interface with the
            // interactor class named after it, without the leading I.
            if (typeof(IApplicationSpecificActions) == fdtInterface)
            {
                // The interactor is built with its parameterless constructor. The wrapped object,
                // service and parent reach it only through Initialize, which is called before it
                // leaves this method.
                ApplicationSpecificActionsInteractor interactor = new ApplicationSpecificActionsInteractor();
                // The cast throws InvalidCastException when actualObject does not implement the
                // requested interface. A null actualObject passes the cast and reaches Initialize
                // as null. Every branch below follows the same construct, Initialize, return
                // sequence.
                interactor.Initialize((IApplicationSpecificActions)actualObject, infrastructureService, parent);
                // Ownership of the returned interactor passes to the caller; nothing here keeps a
                // reference to it.
                return interactor;
            }

            if (typeof(IAuditTrail) == fdtInterface)
            {
                AuditTrailInteractor interactor = new AuditTrailInteractor();
                interactor.Initialize((IAuditTrail)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(IChannels) == fdtInterface)
            {
                ChannelsInteractor interactor = new ChannelsInteractor();
                interactor.Initialize((IChannels)actualObject, infrastructureService, parent);
                return interactor;
            }

            // Qualified with Fdt.Dtm, so this branch matches only that namespace's
            // IChildDtmEvents.
            if (typeof(Fdt.Dtm.IChildDtmEvents) == fdtInterface)
            {
                ChildDtmEventsInteractor interactor = new ChildDtmEventsInteractor();
                interactor.Initialize((Fdt.Dtm.IChildDtmEvents)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(ICommandFunction) == fdtInterface)
            {
                CommandFunctionInteractor interactor = new CommandFunctionInteractor();
                interactor.Initialize((ICommandFunction)actualObject, infrastructureService, parent);
                return interactor;
            }

            // ICommunicationChannel, ICommunicationChannelProxy and ICommunication each get their
            // own interactor. Since matching is exact, an object requested as
            // ICommunicationChannel is wrapped as a CommunicationChannelInteractor even if it also
            // implements the proxy interface.
            if (typeof(ICommunicationChannel) == fdtInterface)
            {
                CommunicationChannelInteractor interactor = new CommunicationChannelInteractor();
                interactor.Initialize((ICommunicationChannel)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(ICommunicationChannelProxy) == fdtInterface)
            {
                CommunicationChannelProxyInteractor interactor = new CommunicationChannelProxyInteractor();
                interactor.Initialize((ICommunicationChannelProxy)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(ICommunication) == fdtInterface)
            {
                CommunicationInteractor interactor = new CommunicationInteractor();
                interactor.Initialize((ICommunication)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(IComparison) == fdtInterface)
            {
                ComparisonInteractor interactor = new ComparisonInteractor();
                interactor.Initialize((IComparison)actualObject, infrastructureService, parent);
                return interactor;
            }

            // The three data-set interfaces each have their own interactor class. Exact matching
            // keeps IDataSubsetDictionary from being served by the IDataSubset branch and the
            // reverse.
            if (typeof(IDataset) == fdtInterface)
            {
                DatasetInteractor interactor = new DatasetInteractor();
                interactor.Initialize((IDataset)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(IDataSubsetDictionary) == fdtInterface)
            {
                DataSubsetDictionaryInteractor interactor = new DataSubsetDictionaryInteractor();
                interactor.Initialize((IDataSubsetDictionary)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(IDataSubset) == fdtInterface)
            {
                DataSubsetInteractor interactor = new DataSubsetInteractor();
                interactor.Initialize((IDataSubset)actualObject, infrastructureService, parent);
                return interactor;
            }

            // Device and instance custom configuration use separate interactors. The instance one,
            // InstanceCustomConfigurationInteractor, attaches no event handlers.
            if (typeof(IDeviceCustomConfiguration) == fdtInterface)
            {
                DeviceCustomConfigurationInteractor interactor = new DeviceCustomConfigurationInteractor();
                interactor.Initialize((IDeviceCustomConfiguration)actualObject, infrastructureService, parent);
                return interactor;
            }

            // The IDeviceData, IInstanceData, INetworkData, IProcessData, IComparison and
            // IReporting branches cover the types returned by the getters of both role-access
            // interactors.
            if (typeof(IDeviceData) == fdtInterface)
            {
                DeviceDataInteractor interactor = new DeviceDataInteractor();
                interactor.Initialize((IDeviceData)actualObject, infrastructureService, parent);
                return interactor;
            }

            // Qualified with Fdt.Dtm, like IChildDtmEvents above, so only that namespace's IDtm
            // matches.
            if (typeof(Fdt.Dtm.IDtm) == fdtInterface)
            {
                DtmInteractor interactor = new DtmInteractor();
                interactor.Initialize((Fdt.Dtm.IDtm)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(IDtmInfoBuilder) == fdtInterface)
            {
                DtmInfoBuilderInteractor interactor = new DtmInfoBuilderInteractor();
                interactor.Initialize((IDtmInfoBuilder)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(IDtmInformation) == fdtInterface)
            {
                DtmInformationInteractor interactor = new DtmInformationInteractor();
                interactor.Initialize((IDtmInformation)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(IDtmMessaging) == fdtInterface)
            {
                DtmMessagingInteractor interactor = new DtmMessagingInteractor();
                interactor.Initialize((IDtmMessaging)actualObject, infrastructureService, parent);
                return interactor;
            }

            // IDtmProxy and IDtm are different branches with different interactor classes. Which
            // one an object gets depends only on the Type passed in, not on what the object
            // implements.
            if (typeof(IDtmProxy) == fdtInterface)
            {
                DtmProxyInteractor interactor = new DtmProxyInteractor();
                interactor.Initialize((IDtmProxy)actualObject, infrastructureService, parent);
                return interactor;
            }

            // The proxy and non-proxy role-access interfaces are separate branches.
            // DtmRoleAccessInteractor also exposes Functions and CommandFunction, whose types have
            // the IFunction and ICommandFunction branches.
            if (typeof(IDtmProxyRoleAccess) == fdtInterface)
            {
                DtmProxyRoleAccessInteractor interactor = new DtmProxyRoleAccessInteractor();
                interactor.Initialize((IDtmProxyRoleAccess)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(IDtmRoleAccess) == fdtInterface)
            {
                DtmRoleAccessInteractor interactor = new DtmRoleAccessInteractor();
                interactor.Initialize((IDtmRoleAccess)actualObject, infrastructureService, parent);
                return interactor;
            }

            // DtmUiFunctionModalInteractor reads UiMessageTypes from an IDtmUiMessaging argument
            // before starting BeginInit. IDtmUiFunctionModal itself has no branch in this method,
            // so requesting it throws.
            if (typeof(IDtmUiMessaging) == fdtInterface)
            {
                DtmUiMessagingInteractor interactor = new DtmUiMessagingInteractor();
                interactor.Initialize((IDtmUiMessaging)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(IFrame) == fdtInterface)
            {
                FrameInteractor interactor = new FrameInteractor();
                interactor.Initialize((IFrame)actualObject, infrastructureService, parent);
                return interactor;
            }

            // Construction is left to CreateFrameUiInteractor so that FrameUiInteractor is not
            // named in this method body. Keep it there for the reason given on that method.
            if (typeof(IFrameUi) == fdtInterface)
            {
                return CreateFrameUiInteractor(actualObject, infrastructureService, parent);
            }

            if (typeof(IFunction) == fdtInterface)
            {
                FunctionInteractor interactor = new FunctionInteractor();
                interactor.Initialize((IFunction)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(IHardwareInformation) == fdtInterface)
            {
                HardwareInformationInteractor interactor = new HardwareInformationInteractor();
                interactor.Initialize((IHardwareInformation)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(IInstanceCustomConfiguration) == fdtInterface)
            {
                InstanceCustomConfigurationInteractor interactor = new InstanceCustomConfigurationInteractor();
                interactor.Initialize((IInstanceCustomConfiguration)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(IInstanceData) == fdtInterface)
            {
                InstanceDataInteractor interactor = new InstanceDataInteractor();
                interactor.Initialize((IInstanceData)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(INetworkData) == fdtInterface)
            {
                NetworkDataInteractor interactor = new NetworkDataInteractor();
                interactor.Initialize((INetworkData)actualObject, infrastructureService, parent);
                return interactor;
            }

            // INetworkInfoValidation and IProcessImageValidation have their own interactors,
            // separate from those for INetworkData and IProcessImage.
            if (typeof(INetworkInfoValidation) == fdtInterface)
            {
                NetworkInfoValidationInteractor interactor = new NetworkInfoValidationInteractor();
                interactor.Initialize((INetworkInfoValidation)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(IOnlineOperation) == fdtInterface)
            {
                OnlineOperationInteractor interactor = new OnlineOperationInteractor();
                interactor.Initialize((IOnlineOperation)actualObject, infrastructureService, parent);
                return interactor;
            }

            // IPhysicalTopology, ISubTopology and ITopology are three separate branches, so each
            // of these topology interfaces gets its own interactor class.
            if (typeof(IPhysicalTopology) == fdtInterface)
            {
                PhysicalTopologyInteractor interactor = new PhysicalTopologyInteractor();
                interactor.Initialize((IPhysicalTopology)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(IPorts) == fdtInterface)
            {
                PortsInteractor interactor = new PortsInteractor();
                interactor.Initialize((IPorts)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(IProcessData) == fdtInterface)
            {
                ProcessDataInteractor interactor = new ProcessDataInteractor();
                interactor.Initialize((IProcessData)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(IProcessImage) == fdtInterface)
            {
                ProcessImageInteractor interactor = new ProcessImageInteractor();
                interactor.Initialize((IProcessImage)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(IProcessImageValidation) == fdtInterface)
            {
                ProcessImageValidationInteractor interactor = new ProcessImageValidationInteractor();
                interactor.Initialize((IProcessImageValidation)actualObject, infrastructureService, parent);
                return interactor;
            }

            // IProgressUi is built inline like the rest; only IFrameUi is moved out to
            // CreateFrameUiInteractor.
            if (typeof(IProgressUi) == fdtInterface)
            {
                ProgressUiInteractor interactor = new ProgressUiInteractor();
                interactor.Initialize((IProgressUi)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(IReporting) == fdtInterface)
            {
                ReportingInteractor interactor = new ReportingInteractor();
                interactor.Initialize((IReporting)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(IScanning) == fdtInterface)
            {
                ScanningInteractor interactor = new ScanningInteractor();
                interactor.Initialize((IScanning)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(IStandardActions) == fdtInterface)
            {
                StandardActionsInteractor interactor = new StandardActionsInteractor();
                interactor.Initialize((IStandardActions)actualObject, infrastructureService, parent);
                return interactor;
            }

            // Passing IStaticFunctionInformation's Type yields
            // StaticFunctionInformationInteractor, never StaticFunctionInteractor, because each is
            // matched separately.
            if (typeof(IStaticFunction) == fdtInterface)
            {
                StaticFunctionInteractor interactor = new StaticFunctionInteractor();
                interactor.Initialize((IStaticFunction)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(IStaticFunctionInformation) == fdtInterface)
            {
                StaticFunctionInformationInteractor interactor = new StaticFunctionInformationInteractor();
                interactor.Initialize((IStaticFunctionInformation)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(ISubscription) == fdtInterface)
            {
                SubscriptionInteractor interactor = new SubscriptionInteractor();
                interactor.Initialize((ISubscription)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(ISubTopology) == fdtInterface)
            {
                SubTopologyInteractor interactor = new SubTopologyInteractor();
                interactor.Initialize((ISubTopology)actualObject, infrastructureService, parent);
                return interactor;
            }

            if (typeof(ITopology) == fdtInterface)
            {
                TopologyInteractor interactor = new TopologyInteractor();
                interactor.Initialize((ITopology)actualObject, infrastructureService, parent);
                return interactor;
            }

            // This is the last supported interface; any other Type falls through to the exception.
            if (typeof(ITrace) == fdtInterface)
            {
                TraceInteractor interactor = new TraceInteractor();
                interactor.Initialize((ITrace)actualObject, infrastructureService, parent);
                return interactor;
            }

            // Raised for any Type without a branch, including a null fdtInterface, which fails
            // every equality test. Callers therefore see ArgumentException rather than
            // ArgumentNullException. The paramName names fdtInterface, and the message text comes
            // from the resource class.
            throw new ArgumentException(InteractionManagerResource.ArgumentExceptionInteractorForRequestedInterfaceNotAvailable, "fdtInterface");
#pragma warning restore 168
        }

        /// <summary>
        /// The frame UI interactor uses the WPF message box types; it is made apart, so the other
        /// interactors also load where WPF is missing (Mono).
        /// </summary>
        private static InteractorBase CreateFrameUiInteractor(object actualObject, IInfrastructureService infrastructureService, InteractorBase parent)
        {
            // Same construct, Initialize, return sequence as the inline branches; the cast to
            // IFrameUi throws InvalidCastException for an object lacking that interface.
            FrameUiInteractor interactor = new FrameUiInteractor();
            interactor.Initialize((IFrameUi)actualObject, infrastructureService, parent);
            return interactor;
        }
    }
}
