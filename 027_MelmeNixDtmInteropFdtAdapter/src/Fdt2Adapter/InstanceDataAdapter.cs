/*
 * Converts me.ModifiedInDtm with DataMapper on every read, with no caching. Modification notices
 * are re-raised through mf, with the instance id and flag unchanged, only when mf is set.
 */
using System;
using Fdt.Dtm.DataAccess;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class InstanceDataAdapter : DataAdapter, IData, IInstanceData
    {
        public ModificationInDtm ModifiedInDtm
        {
            get { return DataMapper.MapValue<ModificationInDtm>(me.ModifiedInDtm); }
        }

        void OnModifiedInDtm(System.Guid instanceId, bool modified)
        {
            if (mf != null)
                mf(instanceId, modified);
        }
    }
}
