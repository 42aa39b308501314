/*
 * Adds device-specific members to DataAdapter. ModifiedInDevice is converted to this namespace's
 * type, and DataModified notifications are relayed to its subscribers.
 */
using System;
using Fdt = Fdt.Interfaces;
using Fdt2 = Fdt;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class DeviceDataAdapter : DataAdapter, Fdt.Dtm.DataAccess.IData, Fdt.Dtm.DataAccess.IDeviceData
    {
        public Fdt.Dtm.DataAccess.ModificationInDevice ModifiedInDevice
        {
            get
            {
                // DataMapper.MapValue converts the inner value to this namespace's
                // ModificationInDevice on every read, and nothing is cached.
                return DataMapper.MapValue<Fdt.Dtm.DataAccess.ModificationInDevice>(adaptedInterface.ModifiedInDevice);
            }
        }

        /// <summary>
        /// Passes the instance id and the modified flag unchanged to DataModified subscribers, if
        /// there are any.
        /// </summary>
        private void DataModified_Invoked(Guid instanceId, bool isModified)
        {
            if(DataModified != null)
                DataModified(instanceId, isModified);
        }
    }
}
