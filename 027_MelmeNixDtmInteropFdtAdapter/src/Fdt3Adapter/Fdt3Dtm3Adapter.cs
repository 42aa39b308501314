/*
 * Presents a wrapped Fdt.Dtm.IDtm as IDtm3. Each facet property, such as information, channels,
 * device data and functions, wraps the matching member of the wrapped DTM in an adapter on first
 * read and caches it in a Lazy field. Later reads return that same adapter, or null if the wrapped
 * member was null on the first read. Scalar properties and operations forward straight to the
 * wrapped DTM, with progress callbacks passed through CallbackAdapterFactory.Wrap. Asynchronous
 * work follows the Begin/End pattern, and UI management and EnableCommunication2 throw
 * NotSupportedException.
 */
namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
    using System;

    using Fdt;
    using Fdt.Dtm;
    using Fdt.Dtm.Channels;
    using Fdt.Dtm.DataAccess;
    using Fdt.Dtm.Functions;
    using Fdt.Dtm.IO;
    using Fdt.Dtm.Network;
    using Fdt.Dtm.ProcessImage;
    using Fdt.Exceptions;
    using Fdt.Frame;

    using MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter;
    using static MelmeNix.DtmInterop.FdtAdapter.DataMapper;

    /// <summary>
    /// Implements Fdt.Dtm.IDtm3.
    /// </summary>
    internal partial class Fdt3Dtm3Adapter : IDtm3
    {
        /// <summary>
        /// Stores the DTM that members forward to; there is no null check, so a null dtm surfaces
        /// as a NullReferenceException on the first member that reads it.
        /// </summary>
        public Fdt3Dtm3Adapter(Fdt.Dtm.IDtm dtm)
        {
            _fdt3Dtm = dtm;
        }

        public IDtmInformation DtmInformation
        {
            get
            {
                // The Lazy is created on the first read with DtmInformationCreate as its factory,
                // and later reads use the cached value without consulting the wrapped DTM again.
                _dtmInformation ??= new Lazy<IDtmInformation>(DtmInformationCreate);

                return _dtmInformation.Value;
            }
        }

        public IDtmUiMessaging DtmUiMessaging
        {
            get
            {
                // The factory reads _fdt3Dtm.DtmUiMessaging twice, once to test for null and once
                // to wrap it. A null result is cached like any other, so a DTM that provides UI
                // messaging only later still yields null here.
                _dtmUiMessaging ??= new Lazy<IDtmUiMessaging>(
                    delegate
                    {
                        if (_fdt3Dtm.DtmUiMessaging is not null)
                        {
                            return new Fdt3DtmUiMessagingAdapter(_fdt3Dtm.DtmUiMessaging);
                        }
                        return null;
                    });

                return _dtmUiMessaging.Value;
            }
        }

        public IHardwareInformation HardwareInformation
        {
            get
            {
                // Example: if the wrapped HardwareInformation is null on the first read, Value is
                // null and stays null for the life of this adapter. If it is present, one
                // Fdt3HardwareInformationAdapter is built and returned on every read.
                _hardwareInformation ??= new Lazy<IHardwareInformation>(
                    delegate
                    {
                        if (_fdt3Dtm.HardwareInformation is not null)
                        {
                            return new Fdt3HardwareInformationAdapter(_fdt3Dtm.HardwareInformation);
                        }
                        return null;
                    });

                return _hardwareInformation.Value;
            }
        }

        public IOnlineOperation OnlineOperations
        {
            get
            {
                // An exception thrown by the wrapped getter or by the adapter constructor inside
                // the factory is cached by the Lazy under its default thread-safety mode and
                // rethrown on every later read.
                _onlineOperation ??= new Lazy<IOnlineOperation>(
                    delegate
                    {
                        if (_fdt3Dtm.OnlineOperations is not null)
                        {
                            return new Fdt3OnlineOperationAdapter(_fdt3Dtm.OnlineOperations);
                        }
                        return null;
                    });

                return _onlineOperation.Value;
            }
        }

        public IChannels Channels
        {
            get
            {
                // Every caller gets the same Fdt3ChannelsAdapter instance, so any state that
                // adapter holds is shared by all of them.
                _channels ??= new Lazy<IChannels>(
                    delegate
                    {
                        if (_fdt3Dtm.Channels is not null)
                        {
                            return new Fdt3ChannelsAdapter(_fdt3Dtm.Channels);
                        }
                        return null;
                    });

                return _channels.Value;
            }
        }

        public IDeviceData DeviceData
        {
            get
            {
                // Wraps the device data in Fdt3DeviceDataAdapter, whose ModifiedInDevice converts
                // the wrapped value through MapValue.
                _deviceData ??= new Lazy<IDeviceData>(
                    delegate
                    {
                        if (_fdt3Dtm.DeviceData is not null)
                        {
                            return new Fdt3DeviceDataAdapter(_fdt3Dtm.DeviceData);
                        }
                        return null;
                    });

                return _deviceData.Value;
            }
        }

        public Fdt.Dtm.DataAccess.IInstanceData InstanceData
        {
            get
            {
                // Uses InstanceDataCreate as the factory, which wraps the DTM's instance data in
                // Fdt3InstanceDataAdapter or returns null.
                _instanceData ??= new Lazy<Fdt.Dtm.DataAccess.IInstanceData>(InstanceDataCreate);

                return _instanceData.Value;
            }
        }

        public IFunction Functions
        {
            get
            {
                _functions ??= new Lazy<IFunction>(
                    delegate
                    {
                        if (_fdt3Dtm.Functions is not null)
                        {
                            return new Fdt3FunctionAdapter(_fdt3Dtm.Functions);
                        }
                        return null;
                    });

                return _functions.Value;
            }
        }

        public ICommandFunction CommandFunction
        {
            get
            {
                _commandFunction ??= new Lazy<ICommandFunction>(
                    delegate
                    {
                        if (_fdt3Dtm.CommandFunction is not null)
                        {
                            return new Fdt3CommandFunctionAdapter(_fdt3Dtm.CommandFunction);
                        }
                        return null;
                    });

                return _commandFunction.Value;
            }
        }

        public INetworkData NetworkData
        {
            get
            {
                // Uses Fdt3NetworkDataCreate as the factory, which returns null when the wrapped
                // DTM has no network data.
                _networkData ??= new Lazy<INetworkData>(Fdt3NetworkDataCreate);

                return _networkData.Value;
            }
        }

        public IProcessData ProcessData
        {
            get
            {
                _processData ??= new Lazy<IProcessData>(
                    delegate
                    {
                        if (_fdt3Dtm.ProcessData is not null)
                        {
                            return new Fdt3ProcessDataAdapter(_fdt3Dtm.ProcessData);
                        }
                        return null;
                    });

                return _processData.Value;
            }
        }

        public IProcessImage ProcessImage
        {
            get
            {
                _processImage ??= new Lazy<IProcessImage>(
                    delegate
                    {
                        if (_fdt3Dtm.ProcessImage is not null)
                        {
                            return new Fdt3ProcessImageAdapter(_fdt3Dtm.ProcessImage);
                        }
                        return null;
                    });

                return _processImage.Value;
            }
        }

        public IChildDtmEvents ChildDtmEvents
        {
            get
            {
                // Follows the same pattern as the properties above: the first read decides the
                // value for the life of this adapter.
                _childDtmEvents ??= new Lazy<IChildDtmEvents>(
                    delegate
                    {
                        if (_fdt3Dtm.ChildDtmEvents is not null)
                        {
                            return new Fdt3ChildDtmEventsAdapter(_fdt3Dtm.ChildDtmEvents);
                        }
                        return null;
                    });

                return _childDtmEvents.Value;
            }
        }

        public IComparison Comparison
        {
            get
            {
                _comparison ??= new Lazy<IComparison>(
                    delegate
                    {
                        if (_fdt3Dtm.Comparison is not null)
                        {
                            return new Fdt3ComparisonAdapter(_fdt3Dtm.Comparison);
                        }
                        return null;
                    });

                return _comparison.Value;
            }
        }

        public IReporting Reporting
        {
            get
            {
                _reporting ??= new Lazy<IReporting>(
                    delegate
                    {
                        if (_fdt3Dtm.Reporting is not null)
                        {
                            return new Fdt3ReportingAdapter(_fdt3Dtm.Reporting);
                        }
                        return null;
                    });

                return _reporting.Value;
            }
        }

        public INetworkInfoValidation NetworkInfoValidation
        {
            get
            {
                // Uses NetworkInfoValidationCreate as the factory, with the same null rule.
                _networkInfoValidation ??= new Lazy<INetworkInfoValidation>(NetworkInfoValidationCreate);

                return _networkInfoValidation.Value;
            }
        }

        public IPorts Ports
        {
            get
            {
                // Uses PortsCreate as the factory; the first read fixes the result for the life of
                // this adapter.
                _ports ??= new Lazy<IPorts>(PortsCreate);

                return _ports.Value;
            }
        }

        public IDtmMessaging DtmMessaging
        {
            get
            {
                _dtmMessaging ??= new Lazy<IDtmMessaging>(DtmMessagingCreate);

                return _dtmMessaging.Value;
            }
        }

        public Fdt.Dtm.AccessControl.IInstanceCustomConfiguration InstanceCustomConfiguration
        {
            get
            {
                // Uses an inline delegate, whereas DeviceCustomConfiguration below uses a named
                // factory method; both return null when the wrapped member is null.
                _instanceCustomConfiguration ??= new Lazy<Fdt.Dtm.AccessControl.IInstanceCustomConfiguration>(
                    delegate
                    {
                        if (_fdt3Dtm.InstanceCustomConfiguration is not null)
                        {
                            return new Fdt3InstanceCustomConfigurationAdapter(_fdt3Dtm.InstanceCustomConfiguration);
                        }
                        return null;
                    });

                return _instanceCustomConfiguration.Value;
            }
        }

        public Fdt.Dtm.AccessControl.IDeviceCustomConfiguration DeviceCustomConfiguration
        {
            get
            {
                _deviceCustomConfiguration ??= new Lazy<Fdt.Dtm.AccessControl.IDeviceCustomConfiguration>(DeviceCustomConfigurationCreate);

                return _deviceCustomConfiguration.Value;
            }
        }

        /// <summary>
        /// Always throws NotSupportedException, and no wrapped DTM member is consulted.
        /// </summary>
        public IDtmUiManagement DtmUiManagement
        {
            get
            {
                throw new NotSupportedException();
            }
        }

        /// <summary>
        /// Forwarded on every read and not cached, so it reflects what the wrapped DTM reports at
        /// that moment.
        /// </summary>
        public Version FdtVersion
        {
            get
            {
                return _fdt3Dtm.FdtVersion;
            }
        }

        public Guid DtmSystemTag
        {
            get
            {
                return _fdt3Dtm.DtmSystemTag;
            }
        }

        /// <summary>
        /// Both accessors go straight to the wrapped DTM and this adapter keeps no copy, so what
        /// the getter returns after a set depends on the wrapped DTM.
        /// </summary>
        public string DtmSystemGuiLabel
        {
            get
            {
                return _fdt3Dtm.DtmSystemGuiLabel;
            }

            set
            {
                _fdt3Dtm.DtmSystemGuiLabel = value;
            }
        }

        /// <summary>
        /// Converts the wrapped trace level with MapValue into this interface's TraceEventType on
        /// every read.
        /// </summary>
        public TraceEventType TraceLevel
        {
            get
            {
                return MapValue<TraceEventType>(_fdt3Dtm.TraceLevel);
            }
        }

        /// <summary>
        /// Passes the data set id and the new-instance flag to
        /// _configurationBeforeTransactionOpened when that delegate is set; otherwise the call does
        /// nothing.
        /// </summary>
        private void OnConfigurationBeforeTransactionOpened(Guid dataSetId, bool newInstanceCreation)
        {
            if (_configurationBeforeTransactionOpened is not null)
                _configurationBeforeTransactionOpened(dataSetId, newInstanceCreation);
        }

        /// <summary>
        /// Only the progress callback is wrapped; callback and state pass through unchanged. The
        /// returned IAsyncResult comes from the wrapped DTM and is the one to hand to
        /// EndConfiguration.
        /// </summary>
        public IAsyncResult BeginConfiguration(ProgressCallback progressCallback, AsyncCallback callback, object state)
        {
            return _fdt3Dtm.BeginConfiguration(CallbackAdapterFactory.Wrap(progressCallback), callback, state);
        }

        public void EndConfiguration(IAsyncResult ar)
        {
            // Nothing here catches exceptions, so any exception from the wrapped EndConfiguration
            // propagates to the caller.
            _fdt3Dtm.EndConfiguration(ar);
        }

        public void Run()
        {
            _fdt3Dtm.Run();
        }

        /// <summary>
        /// Always throws NotSupportedException; none of the arguments are used and the wrapped DTM
        /// is not contacted.
        /// </summary>
        public void EnableCommunication2(Fdt.Frame.ICommunicationChannelProxy proxy, ConnectMode connectMode, DeviceTypeCheckMode deviceTypeCheckMode)
        {
            throw new NotSupportedException();
        }

        public void DisableCommunication()
        {
            _fdt3Dtm.DisableCommunication();
        }

        /// <summary>
        /// Works as a Begin/End pair like BeginConfiguration; pass the returned IAsyncResult to
        /// EndStopCommunication.
        /// </summary>
        public IAsyncResult BeginStopCommunication(ProgressCallback progressCallback, AsyncCallback callback, object state)
        {
            return _fdt3Dtm.BeginStopCommunication(CallbackAdapterFactory.Wrap(progressCallback), callback, state);
        }

        public void EndStopCommunication(IAsyncResult ar)
        {
            _fdt3Dtm.EndStopCommunication(ar);
        }

        /// <summary>
        /// Forwards instanceDataChanged unchanged along with the wrapped progress callback; finish
        /// the operation with EndRelease.
        /// </summary>
        public IAsyncResult BeginRelease(bool instanceDataChanged, ProgressCallback progressCallback, AsyncCallback callback, object state)
        {
            return _fdt3Dtm.BeginRelease(instanceDataChanged, CallbackAdapterFactory.Wrap(progressCallback), callback, state);
        }

        public void EndRelease(IAsyncResult ar)
        {
            _fdt3Dtm.EndRelease(ar);
        }

        public IDtmRoleAccess GetDtmRoleAccess(Guid roleSystemTag)
        {
            // Returns a new Fdt3DtmRoleAccessAdapter on every call, with no caching and no null
            // check on what the wrapped DTM returns. Two calls with the same roleSystemTag give
            // two distinct adapters.
            return new Fdt3DtmRoleAccessAdapter(_fdt3Dtm.GetDtmRoleAccess(roleSystemTag));
        }

        /// <summary>
        /// Serves as the factory for the DtmInformation Lazy: it wraps the DTM's information in
        /// Fdt3DtmInformationAdapter, or returns null when there is none.
        /// </summary>
        private IDtmInformation DtmInformationCreate()
        {
            if (_fdt3Dtm.DtmInformation is not null)
            {
                return new Fdt3DtmInformationAdapter(_fdt3Dtm.DtmInformation);
            }
            return null;
        }

        /// <summary>
        /// Builds a fresh Fdt3DtmUiMessagingAdapter on every call, without the caching that the
        /// DtmUiMessaging property applies.
        /// </summary>
        private IDtmUiMessaging DtmUiMessagingCreate()
        {
            if (_fdt3Dtm.DtmUiMessaging is not null)
            {
                return new Fdt3DtmUiMessagingAdapter(_fdt3Dtm.DtmUiMessaging);
            }
            return null;
        }

        private IHardwareInformation HardwareInformationCreate()
        {
            if (_fdt3Dtm.HardwareInformation is not null)
            {
                return new Fdt3HardwareInformationAdapter(_fdt3Dtm.HardwareInformation);
            }
            return null;
        }

        private IOnlineOperation OnlineOperationCreate()
        {
            if (_fdt3Dtm.OnlineOperations is not null)
            {
                return new Fdt3OnlineOperationAdapter(_fdt3Dtm.OnlineOperations);
            }
            return null;
        }

        /// <summary>
        /// Returns a new adapter per call, independent of the cached instance handed out by the
        /// Channels property.
        /// </summary>
        private IChannels ChannelsCreate()
        {
            if (_fdt3Dtm.Channels is not null)
            {
                return new Fdt3ChannelsAdapter(_fdt3Dtm.Channels);
            }
            return null;
        }

        private IDeviceData DeviceDataCreate()
        {
            if (_fdt3Dtm.DeviceData is not null)
            {
                return new Fdt3DeviceDataAdapter(_fdt3Dtm.DeviceData);
            }
            return null;
        }

        /// <summary>
        /// Serves as the factory for the InstanceData Lazy and returns null when the wrapped DTM
        /// has no instance data.
        /// </summary>
        private Fdt.Dtm.DataAccess.IInstanceData InstanceDataCreate()
        {
            if (_fdt3Dtm.InstanceData is not null)
            {
                return new Fdt3InstanceDataAdapter(_fdt3Dtm.InstanceData);
            }
            return null;
        }

        private IFunction FunctionsCreate()
        {
            if (_fdt3Dtm.Functions is not null)
            {
                return new Fdt3FunctionAdapter(_fdt3Dtm.Functions);
            }
            return null;
        }

        private ICommandFunction CommandFunctionsCreate()
        {
            if (_fdt3Dtm.CommandFunction is not null)
            {
                return new Fdt3CommandFunctionAdapter(_fdt3Dtm.CommandFunction);
            }
            return null;
        }

        /// <summary>
        /// Serves as the factory for the NetworkData Lazy.
        /// </summary>
        private INetworkData Fdt3NetworkDataCreate()
        {
            if (_fdt3Dtm.NetworkData is not null)
            {
                return new Fdt3NetworkDataAdapter(_fdt3Dtm.NetworkData);
            }
            return null;
        }

        private IProcessData ProcessDataCreate()
        {
            if (_fdt3Dtm.ProcessData is not null)
            {
                return new Fdt3ProcessDataAdapter(_fdt3Dtm.ProcessData);
            }
            return null;
        }

        private IProcessImage ProcessImageCreate()
        {
            if (_fdt3Dtm.ProcessImage is not null)
            {
                return new Fdt3ProcessImageAdapter(_fdt3Dtm.ProcessImage);
            }
            return null;
        }

        private IChildDtmEvents ChildDtmEventsCreate()
        {
            if (_fdt3Dtm.ChildDtmEvents is not null)
            {
                return new Fdt3ChildDtmEventsAdapter(_fdt3Dtm.ChildDtmEvents);
            }
            return null;
        }

        private IComparison ComparisonCreate()
        {
            if (_fdt3Dtm.Comparison is not null)
            {
                return new Fdt3ComparisonAdapter(_fdt3Dtm.Comparison);
            }
            return null;
        }

        private IReporting ReportingCreate()
        {
            if (_fdt3Dtm.Reporting is not null)
            {
                return new Fdt3ReportingAdapter(_fdt3Dtm.Reporting);
            }
            return null;
        }

        /// <summary>
        /// Serves as the factory for the NetworkInfoValidation Lazy.
        /// </summary>
        private INetworkInfoValidation NetworkInfoValidationCreate()
        {
            if (_fdt3Dtm.NetworkInfoValidation is not null)
            {
                return new Fdt3NetworkInfoValidationAdapter(_fdt3Dtm.NetworkInfoValidation);
            }
            return null;
        }

        private IPorts PortsCreate()
        {
            if (_fdt3Dtm.Ports is not null)
            {
                return new Fdt3PortsAdapter(_fdt3Dtm.Ports);
            }
            return null;
        }

        /// <summary>
        /// Serves as the factory for the DtmMessaging Lazy; it returns null when the wrapped DTM
        /// has no messaging.
        /// </summary>
        private IDtmMessaging DtmMessagingCreate()
        {
            if (_fdt3Dtm.DtmMessaging is not null)
            {
                return new Fdt3DtmMessagingAdapter(_fdt3Dtm.DtmMessaging);
            }
            return null;
        }

        private Fdt.Dtm.AccessControl.IInstanceCustomConfiguration InstanceCustomConfigurationCreate()
        {
            if (_fdt3Dtm.InstanceCustomConfiguration is not null)
            {
                return new Fdt3InstanceCustomConfigurationAdapter(_fdt3Dtm.InstanceCustomConfiguration);
            }
            return null;
        }

        /// <summary>
        /// Serves as the factory for the DeviceCustomConfiguration Lazy.
        /// </summary>
        private Fdt.Dtm.AccessControl.IDeviceCustomConfiguration DeviceCustomConfigurationCreate()
        {
            if (_fdt3Dtm.DeviceCustomConfiguration is not null)
            {
                return new Fdt3DeviceCustomConfigurationAdapter(_fdt3Dtm.DeviceCustomConfiguration);
            }
            return null;
        }
    }
}
