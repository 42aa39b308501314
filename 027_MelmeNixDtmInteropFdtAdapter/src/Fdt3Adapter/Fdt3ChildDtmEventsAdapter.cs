/*
 * Relays child DTM change notices to pp. Address info changes carry both the parent and child
 * instance ids, in the order received. General data changes carry only the child's.
 */
using System;
using Fdt.Dtm;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
    internal partial class Fdt3ChildDtmEventsAdapter : Fdt.Dtm.IChildDtmEvents
    {
        public void AddressInfoChanged(Guid parentDtmInstanceId, Guid dtmInstanceId)
        {
            pp.AddressInfoChanged(parentDtmInstanceId, dtmInstanceId);
        }

        public void GeneralChildDataChanged(Guid dtmInstanceId)
        {
            pp.GeneralChildDataChanged(dtmInstanceId);
        }
    }
}
