/*
 * Exposes instance data from m_fdt3InstanceData. It maps the modification state through DataMapper
 * and raises this adapter's data-changed event with the component id and modified flag.
 */
using System;
using MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter;
using Fdt.Dtm.DataAccess;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
	internal partial class Fdt3InstanceDataAdapter : Fdt3DataAdapter, IInstanceData
	{
		public ModificationInDtm ModifiedInDtm
		{
			get
			{
				return DataMapper.MapValue<ModificationInDtm>(m_fdt3InstanceData.ModifiedInDtm);
			}
		}

		/// <summary>
		/// Does nothing when no handler is subscribed.
		/// </summary>
		private void OnDataChanged(Guid compId, bool isModified)
		{
			if(m_dataChangedEvent != null)
				m_dataChangedEvent(compId, isModified);
		}
	}
}
