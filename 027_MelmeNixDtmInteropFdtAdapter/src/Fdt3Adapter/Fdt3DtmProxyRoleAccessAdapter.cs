/*
 * Presents a wrapped role-specific proxy view as Fdt.Frame.IDtmProxyRoleAccess. Device, instance,
 * network and process data, comparison and reporting are each wrapped in an adapter on first read
 * and cached in a Lazy field. A wrapped member that is null on that first read leaves the property
 * null for good. Dispose forwards to the wrapped object.
 */
namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
    using System;

    using Fdt.Dtm;
    using Fdt.Dtm.DataAccess;
    using Fdt.Dtm.IO;
    using Fdt.Dtm.Network;
    using Fdt.Exceptions;

    /// <summary>
    /// Implements Fdt.Frame.IDtmProxyRoleAccess.
    /// </summary>
    internal partial class Fdt3DtmProxyRoleAccessAdapter : Fdt.Frame.IDtmProxyRoleAccess
    {
        public IDeviceData DeviceData
        {
            get
            {
                // Reads the wrapped DeviceData twice inside the factory, once for the null test
                // and once to wrap it. The resulting Fdt3DeviceDataAdapter is shared by all later
                // reads.
                _deviceData ??= new Lazy<IDeviceData>(
                    delegate
                    {
                        if (_fdt3DtmProxyRoleAccess.DeviceData is not null)
                        {
                            return new Fdt3DeviceDataAdapter(_fdt3DtmProxyRoleAccess.DeviceData);
                        }
                        return null;
                    });

                return _deviceData.Value;
            }
        }

        public IInstanceData InstanceData
        {
            get
            {
                // Example: if InstanceData is null when first read, the Lazy stores null and later
                // reads skip the wrapped object entirely.
                _instanceData ??= new Lazy<IInstanceData>(
                    delegate
                    {
                        if (_fdt3DtmProxyRoleAccess.InstanceData is not null)
                        {
                            return new Fdt3InstanceDataAdapter(_fdt3DtmProxyRoleAccess.InstanceData);
                        }
                        return null;
                    });

                return _instanceData.Value;
            }
        }

        public INetworkData NetworkData
        {
            get
            {
                // Uses NetworkDataCreate as the factory, with the same null rule as the inline
                // delegates.
                _networkData ??= new Lazy<INetworkData>(NetworkDataCreate);

                return _networkData.Value;
            }
        }

        public IProcessData ProcessData
        {
            get
            {
                // Uses ProcessDataCreate as the factory.
                _processData ??= new Lazy<IProcessData>(ProcessDataCreate);

                return _processData.Value;
            }
        }

        public IComparison Comparison
        {
            get
            {
                // An exception from the wrapped getter inside this delegate is cached by the Lazy
                // and rethrown on each later read.
                _comparison ??= new Lazy<IComparison>(
                    delegate
                    {
                        if (_fdt3DtmProxyRoleAccess.Comparison is not null)
                        {
                            return new Fdt3ComparisonAdapter(_fdt3DtmProxyRoleAccess.Comparison);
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
                // Uses ReportingCreate as the factory.
                _reporting ??= new Lazy<IReporting>(ReportingCreate);

                return _reporting.Value;
            }
        }


        /// <summary>
        /// Disposes only the wrapped role access; the cached adapters are not disposed here.
        /// </summary>
        public void Dispose()
        {
            _fdt3DtmProxyRoleAccess.Dispose();
        }


        /// <summary>
        /// Returns a new adapter on each call, without the caching that the DeviceData property
        /// adds.
        /// </summary>
        private IDeviceData DeviceDataCreate()
        {
            if (_fdt3DtmProxyRoleAccess.DeviceData is not null)
            {
                return new Fdt3DeviceDataAdapter(_fdt3DtmProxyRoleAccess.DeviceData);
            }
            return null;
        }

        private IInstanceData InstanceDataCreate()
        {
            if (_fdt3DtmProxyRoleAccess.InstanceData is not null)
            {
                return new Fdt3InstanceDataAdapter(_fdt3DtmProxyRoleAccess.InstanceData);
            }
            return null;
        }

        /// <summary>
        /// Serves as the factory for the NetworkData Lazy and returns null when the wrapped object
        /// has none.
        /// </summary>
        private INetworkData NetworkDataCreate()
        {
            if (_fdt3DtmProxyRoleAccess.NetworkData is not null)
            {
                return new Fdt3NetworkDataAdapter(_fdt3DtmProxyRoleAccess.NetworkData);
            }
            return null;
        }

        private IProcessData ProcessDataCreate()
        {
            if (_fdt3DtmProxyRoleAccess.ProcessData is not null)
            {
                return new Fdt3ProcessDataAdapter(_fdt3DtmProxyRoleAccess.ProcessData);
            }
            return null;
        }

        /// <summary>
        /// Builds a new Fdt3ComparisonAdapter per call, independent of the cached Comparison
        /// property.
        /// </summary>
        private IComparison ComparisonCreate()
        {
            if (_fdt3DtmProxyRoleAccess.Comparison is not null)
            {
                return new Fdt3ComparisonAdapter(_fdt3DtmProxyRoleAccess.Comparison);
            }
            return null;
        }

        private IReporting ReportingCreate()
        {
            if (_fdt3DtmProxyRoleAccess.Reporting is not null)
            {
                return new Fdt3ReportingAdapter(_fdt3DtmProxyRoleAccess.Reporting);
            }
            return null;
        }
    }
}
