/*
 * Completes add, move and remove connection operations on ok. Each End call takes the IAsyncResult
 * from the matching begin on ok and lets any failure ok reports reach the caller.
 */
using System;
using Fdt.Frame;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class PhysicalTopologyAdapter : IPhysicalTopology
    {
        public void EndAddConnection(IAsyncResult asyncResult)
        {
            ok.EndAddConnection(asyncResult);
        }

        public void EndMoveConnection(IAsyncResult asyncResult)
        {
            ok.EndMoveConnection(asyncResult);
        }

        public void EndRemoveConnection(IAsyncResult asyncResult)
        {
            ok.EndRemoveConnection(asyncResult);
        }
    }
}
