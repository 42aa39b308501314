/*
 * Adapts wrapped device data to IDeviceData, mapping its modification state and raising a load
 * notification through an optional delegate.
 */
namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
    using System;

    using Fdt.Dtm.DataAccess;
    using Fdt.Dtm.Extensions;
    using Fdt.Exceptions;
    using static MelmeNix.DtmInterop.FdtAdapter.DataMapper;

    internal partial class Fdt3DeviceDataAdapter : Fdt3DataAdapter, IDeviceData
    {
        /// <summary>
        /// The new modifier hides the inherited member, so code holding a Fdt3DataAdapter reference
        /// reaches the base version instead of this mapped one.
        /// </summary>
        public new ModificationInDevice ModifiedInDevice { get { return MapValue<ModificationInDevice>(_fdt3DeviceData.ModifiedInDevice); } }

        private void OnDeviceDataLoaded(Guid formatId, bool usingDefaults)
        {
            if (DeviceDataLoaded is not null)
                DeviceDataLoaded(formatId, usingDefaults);
        }
    }
}
