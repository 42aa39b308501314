/*
 * Forwards two child-DTM change notifications to the wrapped events object. The instance and
 * channel Guids pass through unchanged, and nothing is converted.
 */
using System;
using Fdt = Fdt.Interfaces;
using Fdt2 = Fdt;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class ChildDtmEventsAdapter : Fdt.Dtm.IChildDtmEvents
    {
        public void AddressInfoChanged(Guid childInstanceId, Guid communicagtionChannelUid)
        {
            adaptedInterface.AddressInfoChanged(childInstanceId, communicagtionChannelUid);
        }

        public void GeneralChildDataChanged(Guid childInstanceId)
        {
            adaptedInterface.GeneralChildDataChanged(childInstanceId);
        }
    }
}
