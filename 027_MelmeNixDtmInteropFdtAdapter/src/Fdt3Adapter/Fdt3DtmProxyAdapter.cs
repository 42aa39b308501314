/*
 * Presents a wrapped DTM proxy as Fdt.Frame.IDtmProxy. Identity properties forward on every read.
 * Each data facet (instance, device, network and process data, hardware information, comparison,
 * reporting, ports, messaging) is wrapped in an adapter on first read and cached in a Lazy field,
 * with null cached when the wrapped facet is null. Role access is wrapped anew on each request,
 * and Dispose forwards to the wrapped proxy.
 */
namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
    using System;

    using Fdt.Dtm;
    using Fdt.Dtm.DataAccess;
    using Fdt.Dtm.IO;
    using Fdt.Dtm.Network;
    using Fdt.Frame;

    /// <summary>
    /// Implements Fdt.Frame.IDtmProxy.
    /// </summary>
    internal partial class Fdt3DtmProxyAdapter : IDtmProxy
    {
        /// <summary>
        /// Read from the wrapped proxy on every access; neither the tag nor the label is cached.
        /// </summary>
        public Guid DtmSystemTag
        {
            get
            {
                return _fdt3DtmProxy.DtmSystemTag;
            }
        }

        public string DtmSystemGuiLabel
        {
            get
            {
                return _fdt3DtmProxy.DtmSystemGuiLabel;
            }
        }

        public IInstanceData InstanceData
        {
            get
            {
                // Has the same effect as ??=: the Lazy is created once, on the first read, with
                // InstanceDataCreate as its factory.
                _instanceData = _instanceData ?? new Lazy<IInstanceData>(InstanceDataCreate);

                return _instanceData.Value;
            }
        }

        public IDeviceData DeviceData
        {
            get
            {
                // The factory reads the wrapped DeviceData twice, first testing for null and then
                // wrapping it. If it was null on the first read, this property returns null from
                // then on.
                _deviceData ??= new Lazy<IDeviceData>(
                    delegate
                    {
                        if (_fdt3DtmProxy.DeviceData is not null)
                        {
                            return new Fdt3DeviceDataAdapter(_fdt3DtmProxy.DeviceData);
                        }
                        return null;
                    });

                return _deviceData.Value;
            }
        }

        public INetworkData NetworkData
        {
            get
            {
                // Example: a proxy whose NetworkData is present on the first read yields one
                // Fdt3NetworkDataAdapter, and every later read returns that same instance.
                _networkData ??= new Lazy<INetworkData>(
                    delegate
                    {
                        if (_fdt3DtmProxy.NetworkData is not null)
                        {
                            return new Fdt3NetworkDataAdapter(_fdt3DtmProxy.NetworkData);
                        }
                        return null;
                    });

                return _networkData.Value;
            }
        }

        public IProcessData ProcessData
        {
            get
            {
                // Uses ProcessDataCreate as the factory, which applies the same null check.
                _processData ??= new Lazy<IProcessData>(ProcessDataCreate);

                return _processData.Value;
            }
        }

        public IHardwareInformation HardwareInformation
        {
            get
            {
                _hardwareInformation ??= new Lazy<IHardwareInformation>(
                    delegate
                    {
                        if (_fdt3DtmProxy.HardwareInformation is not null)
                        {
                            return new Fdt3HardwareInformationAdapter(_fdt3DtmProxy.HardwareInformation);
                        }
                        return null;
                    });

                return _hardwareInformation.Value;
            }
        }

        public IComparison Comparison
        {
            get
            {
                // Uses ComparisonCreate as the factory; the first read fixes the result for the
                // life of this adapter.
                _comparison ??= new Lazy<IComparison>(ComparisonCreate);

                return _comparison.Value;
            }
        }

        public IReporting Reporting
        {
            get
            {
                _reporting ??= new Lazy<IReporting>(ReportingCreate);

                return _reporting.Value;
            }
        }

        public IPorts Ports
        {
            get
            {
                _ports ??= new Lazy<IPorts>(PortsCreate);

                return _ports.Value;
            }
        }

        public IDtmMessaging DtmMessaging
        {
            get
            {
                // Exceptions from the wrapped getter or the adapter constructor are cached by the
                // Lazy and rethrown on each later read.
                _dtmMessaging ??= new Lazy<IDtmMessaging>(
                    delegate
                    {
                        if (_fdt3DtmProxy.DtmMessaging is not null)
                        {
                            return new Fdt3DtmMessagingAdapter(_fdt3DtmProxy.DtmMessaging);
                        }
                        return null;
                    });

                return _dtmMessaging.Value;
            }
        }

        public IDtmProxyRoleAccess GetDtmProxyRoleAccess(Guid roleSystemTag)
        {
            // Builds a new Fdt3DtmProxyRoleAccessAdapter on every call and does not check the
            // wrapped result for null.
            return new Fdt3DtmProxyRoleAccessAdapter(_fdt3DtmProxy.GetDtmProxyRoleAccess(roleSystemTag));
        }


        /// <summary>
        /// Only the wrapped proxy is disposed; adapters already cached in the Lazy fields stay
        /// referenced by this object.
        /// </summary>
        public void Dispose()
        {
            _fdt3DtmProxy.Dispose();
        }


        /// <summary>
        /// Serves as the factory for InstanceData and returns null when the wrapped proxy has no
        /// instance data.
        /// </summary>
        private IInstanceData InstanceDataCreate()
        {
            if (_fdt3DtmProxy.InstanceData is not null)
            {
                return new Fdt3InstanceDataAdapter(_fdt3DtmProxy.InstanceData);
            }
            return null;
        }

        /// <summary>
        /// Returns a new adapter per call, unlike the cached DeviceData property.
        /// </summary>
        private IDeviceData DeviceDataCreate()
        {
            if (_fdt3DtmProxy.DeviceData is not null)
            {
                return new Fdt3DeviceDataAdapter(_fdt3DtmProxy.DeviceData);
            }
            return null;
        }

        private INetworkData NetworkDataCreate()
        {
            if (_fdt3DtmProxy.NetworkData is not null)
            {
                return new Fdt3NetworkDataAdapter(_fdt3DtmProxy.NetworkData);
            }
            return null;
        }

        /// <summary>
        /// Serves as the factory for ProcessData.
        /// </summary>
        private IProcessData ProcessDataCreate()
        {
            if (_fdt3DtmProxy.ProcessData is not null)
            {
                return new Fdt3ProcessDataAdapter(_fdt3DtmProxy.ProcessData);
            }
            return null;
        }

        private IHardwareInformation HardwareInformationCreate()
        {
            if (_fdt3DtmProxy.HardwareInformation is not null)
            {
                return new Fdt3HardwareInformationAdapter(_fdt3DtmProxy.HardwareInformation);
            }
            return null;
        }

        /// <summary>
        /// Serves as the factory for Comparison.
        /// </summary>
        private IComparison ComparisonCreate()
        {
            if (_fdt3DtmProxy.Comparison is not null)
            {
                return new Fdt3ComparisonAdapter(_fdt3DtmProxy.Comparison);
            }
            return null;
        }

        /// <summary>
        /// Serves as the factory for Reporting.
        /// </summary>
        private IReporting ReportingCreate()
        {
            if (_fdt3DtmProxy.Reporting is not null)
            {
                return new Fdt3ReportingAdapter(_fdt3DtmProxy.Reporting);
            }
            return null;
        }

        /// <summary>
        /// Serves as the factory for Ports; it returns null when the wrapped proxy has none.
        /// </summary>
        private IPorts PortsCreate()
        {
            if (_fdt3DtmProxy.Ports is not null)
            {
                return new Fdt3PortsAdapter(_fdt3DtmProxy.Ports);
            }
            return null;
        }

        private IDtmMessaging DtmMessagingCreate()
        {
            if (_fdt3DtmProxy.DtmMessaging is not null)
            {
                return new Fdt3DtmMessagingAdapter(_fdt3DtmProxy.DtmMessaging);
            }
            return null;
        }
    }
}
