using System;
using Fdt;
using Fdt.Dtm.DataAccess;
using MelmeNix.DtmInterop.AdapterLib;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    /// <summary>
    /// Provides an asynchronous mechanism for sending and receiving the configuration data
    /// of a <see cref="DtmAdapter"/> instance from/to a remote source.
    /// </summary>
    internal partial class DeviceDataAdapter : DataAdapter, IDeviceData
    {

        /// <summary>
        /// Gets an enumeration that describes the <see cref="MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter.DtmAdapter"/>'s modifications. If data are
        /// read from a remote source which supports a DTM instance to inform about
        /// modifications done by a host system the value is updated accordingly (see
        /// also <see cref="DtmAdapter.Events"/> interface). If the information is not available
        /// the value is set to <see cref="ModificationInDevice.NotAvailable"/>.
        /// </summary>
        public ModificationInDevice ModifiedInDevice { get => DataMapper
            .DataMap<ModificationInDevice>(_externalDeviceData.ModifiedInDevice); }

        /// <summary>
        /// Raises the event only when a handler is set.
        /// </summary>
        private void OnModifiedInDeviceChanged(Guid dtmInstanceId, bool modified)
        {
            _modifiedInDeviceChanged?.Invoke(dtmInstanceId, modified);
        }
    }
}
