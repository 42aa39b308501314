/*
 * Turns an object reference received from the other side into a new proxy object. The interface
 * name carried by the reference is parsed into a Type and looked up in a fixed table of
 * interface-to-proxy types. When the lookup fails, a generic IEnumerable or IEnumerator of
 * KeyValuePair is matched to a closed EnumerableProxy or EnumeratorProxy instead. The chosen type
 * is then built by reflection from the reference, the managed object table and the invocation
 * helper. A name that matches nothing raises RemoteCallException, so callers never receive null.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Reflection;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Exceptions;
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

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    /// <summary>
    /// Creates the proxy for an object reference of the other side, chosen by the interface the
    /// reference names; enumerables and enumerators of key/value pairs get the generic proxies.
    /// </summary>
    internal static class RemoteProxyFactory
    {
        /// <summary>
        /// Lookup uses exact Type equality, so each interface needs its own entry. For example,
        /// IInstanceData has one even though its events come partly from IData. The proxy is chosen
        /// only by the interface the reference names, not by any other interface the remote object
        /// implements. Delegate types such as CancelEventHandler are listed as well, so callbacks
        /// passed across the boundary also get proxies.
        /// </summary>
        private static readonly Dictionary<Type, Type> ProxyTypes = new Dictionary<Type, Type>
            {
                { typeof(IDtm), typeof(DtmRemoteProxy) },
                { typeof(IDtmInfoBuilder), typeof(DtmInfoBuilderRemoteProxy) },
                { typeof(IDtmInformation), typeof(DtmInformationRemoteProxy) },
                { typeof(IDtmUiFunction), typeof(DtmUiFunctionRemoteProxy) },
                { typeof(IDtmUiControlFunction), typeof(DtmUiControlFunctionRemoteProxy) },
                { typeof(IDtmUiFunctionNonModal), typeof(DtmUiFunctionNonModalRemoteProxy) },
                { typeof(IDtmUiFunctionModal), typeof(DtmUiFunctionModalRemoteProxy) },
                { typeof(IDtmUiFunctionDualMode), typeof(DtmUiFunctionDualModeRemoteProxy) },
                { typeof(IDtmUiCommandFunction), typeof(DtmUiCommandFunctionRemoteProxy) },
                { typeof(IStaticFunction), typeof(StaticFunctionRemoteProxy) },
                { typeof(IApplicationSpecificActions), typeof(ApplicationSpecificActionsRemoteProxy) },
                { typeof(IStandardActions), typeof(StandardActionsRemoteProxy) },
                { typeof(IAuditTrail), typeof(AuditTrailRemoteProxy) },
                { typeof(IChannels), typeof(ChannelsRemoteProxy) },
                { typeof(IChildDtmEvents), typeof(ChildDtmEventsRemoteProxy) },
                { typeof(ICommandFunction), typeof(CommandFunctionRemoteProxy) },
                { typeof(ICommunication), typeof(CommunicationRemoteProxy) },
                { typeof(ICommunicationChannel), typeof(CommunicationChannelRemoteProxy) },
                { typeof(ICommunicationChannelProxy), typeof(CommunicationChannelProxyRemoteProxy) },
                { typeof(IComparison), typeof(ComparisonRemoteProxy) },
                { typeof(IDataSubset), typeof(DataSubsetRemoteProxy) },
                { typeof(IDataSubsetDictionary), typeof(DataSubsetDictionaryRemoteProxy) },
                { typeof(IDataset), typeof(DatasetRemoteProxy) },
                { typeof(IDeviceCustomConfiguration), typeof(DeviceCustomConfigurationRemoteProxy) },
                { typeof(IDeviceData), typeof(DeviceDataRemoteProxy) },
                { typeof(IDtmMessaging), typeof(DtmMessagingRemoteProxy) },
                { typeof(IDtmProxy), typeof(DtmProxyRemoteProxy) },
                { typeof(IDtmProxyRoleAccess), typeof(DtmProxyRoleAccessRemoteProxy) },
                { typeof(IDtmRoleAccess), typeof(DtmRoleAccessRemoteProxy) },
                { typeof(IDtmUiMessaging), typeof(DtmUiMessagingRemoteProxy) },
                { typeof(IFrame), typeof(FrameRemoteProxy) },
                { typeof(IFrameUi), typeof(FrameUiRemoteProxy) },
                { typeof(IFunction), typeof(FunctionRemoteProxy) },
                { typeof(IHardwareInformation), typeof(HardwareInformationRemoteProxy) },
                { typeof(IInstanceCustomConfiguration), typeof(InstanceCustomConfigurationRemoteProxy) },
                { typeof(IInstanceData), typeof(InstanceDataRemoteProxy) },
                { typeof(INetworkData), typeof(NetworkDataRemoteProxy) },
                { typeof(INetworkInfoValidation), typeof(NetworkInfoValidationRemoteProxy) },
                { typeof(IOnlineOperation), typeof(OnlineOperationRemoteProxy) },
                { typeof(IPhysicalTopology), typeof(PhysicalTopologyRemoteProxy) },
                { typeof(IPorts), typeof(PortsRemoteProxy) },
                { typeof(IProcessData), typeof(ProcessDataRemoteProxy) },
                { typeof(IProcessImage), typeof(ProcessImageRemoteProxy) },
                { typeof(IProcessImageValidation), typeof(ProcessImageValidationRemoteProxy) },
                { typeof(IProgressUi), typeof(ProgressUiRemoteProxy) },
                { typeof(ITopology), typeof(TopologyRemoteProxy) },
                { typeof(ITrace), typeof(TraceRemoteProxy) },
                { typeof(IUiControl), typeof(UiControlRemoteProxy) },
                { typeof(IUiStatusFacade), typeof(UiStatusFacadeRemoteProxy) },
                { typeof(AbortCallback), typeof(AbortCallbackProxy) },
                { typeof(CancelEventHandler), typeof(CancelEventHandlerProxy) },
                { typeof(CloseMeRequestHandler), typeof(CloseMeRequestHandlerProxy) },
            };

        public static object CreateRemoteProxy(ObjectReference reference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
        {
            // If the name cannot be resolved, interfaceType is null and the generic branch is
            // skipped, so the missing-proxy exception below is raised.
            var interfaceType = TypeParser.GetType(reference.ImplementedInterface);
            Type proxyType = null;
            // The generic fallback runs only when the exact type is absent from the table and is
            // generic. A table hit leaves proxyType set, and the && short-circuits past the
            // fallback.
            if (interfaceType != null && !ProxyTypes.TryGetValue(interfaceType, out proxyType) && interfaceType.IsGenericType)
            {
                var definition = interfaceType.GetGenericTypeDefinition();
                // Only the first generic argument is examined. For
                // IEnumerable<KeyValuePair<string, int>>, item is KeyValuePair<string, int>.
                var item = interfaceType.GetGenericArguments()[0];
                if (item.IsGenericType && item.GetGenericTypeDefinition() == typeof(KeyValuePair<,>))
                {
                    if (definition == typeof(IEnumerable<>))
                    {
                        // The pair's two arguments close the proxy, so the example above yields
                        // EnumerableProxy<string, int>.
                        proxyType = typeof(EnumerableProxy<,>).MakeGenericType(item.GetGenericArguments());
                    }
                    else if (definition == typeof(IEnumerator<>))
                    {
                        // Any other generic definition over a KeyValuePair, such as IList<>,
                        // matches neither branch and leaves proxyType null.
                        proxyType = typeof(EnumeratorProxy<,>).MakeGenericType(item.GetGenericArguments());
                    }
                }
            }

            if (proxyType == null)
            {
                // The message quotes the raw interface name from the reference rather than the
                // parsed type, so it stays informative even when parsing failed. InvariantCulture
                // keeps the text the same on every machine.
                var message = string.Format(CultureInfo.InvariantCulture, "There is no remote proxy for objects of {0}.", reference.ImplementedInterface);
                throw new RemoteCallException(message);
            }

            // The argument array must match the proxies' constructor order of reference, table,
            // then invocation. A proxy type without such a constructor makes CreateInstance throw
            // MissingMethodException. Each call creates a fresh instance, even for a reference
            // that was proxied before.
            return Activator.CreateInstance(
                proxyType,
                BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic,
                null,
                new object[] { reference, managedObjectTable, remoteInvocation },
                CultureInfo.InvariantCulture);
        }
    }
}
