/*
 * Relays notifications about changed address information and changed general child data to an
 * external event receiver, passing the event source and DTM instance GUIDs through unchanged.
 */
using System;
using Fdt.Dtm;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class ChildDtmEventsAdapter : IChildDtmEvents
    {
        public void AddressInfoChanged(Guid eventSourceId, Guid dtmInstanceId)
        {
            _externalDtmEvents.AddressInfoChanged(eventSourceId, dtmInstanceId);
        }

        public void GeneralChildDataChanged(Guid dtmInstanceId)
        {
            _externalDtmEvents.GeneralChildDataChanged(dtmInstanceId);
        }
    }
}
