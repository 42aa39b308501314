/*
 * Presents the jw role-access object through IDtmProxyRoleAccess. Device, instance, network,
 * process, comparison and reporting data are each wrapped on the first read and cached in their
 * own Lazy field. A null from jw at that first read is cached too. Dispose forwards to jw.
 */
using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Frame;
using System;
namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class DtmProxyRoleAccessAdapter : IDisposable, IDtmProxyRoleAccess
    {
        public IDeviceData DeviceData {
			get
			{
				if (jx == null)
				{
					// If jw.DeviceData is null on the first read, jx holds a Lazy whose value is
					// null, and the delegate is not run again.
					jx = new Lazy<IDeviceData>(delegate
					{
						if (jw.DeviceData != null)
						{
							return new DeviceDataAdapter(jw.DeviceData);
						}
						return null;
					});
				}
				return jx.Value;
			}
		}

		public IInstanceData InstanceData
		{
			get
			{
				if (jy == null)
				{
					jy = new Lazy<IInstanceData>(delegate
					{
						if (jw.InstanceData != null)
						{
							return new InstanceDataAdapter(jw.InstanceData);
						}
						return null;
					});
				}
				return jy.Value;
			}
		}

		public INetworkData NetworkData
		{
			get
			{
				if (jz == null)
				{
					// NetworkData, ProcessData and Reporting use the Create methods below;
					// DeviceData, InstanceData and Comparison use inline delegates with the same
					// null test.
					jz = new Lazy<INetworkData>(CreateNetworkData);
				}
				return jz.Value;
			}
		}

		public IProcessData ProcessData
		{
			get
			{
				if (ka == null)
				{
					ka = new Lazy<IProcessData>(CreateProcessData);
				}
				return ka.Value;
			}
		}

		public IComparison Comparison
		{
			get
			{
				if (kb == null)
				{
					kb = new Lazy<IComparison>(delegate
					{
						if (jw.Comparison != null)
						{
							return new ComparisonAdapter(jw.Comparison);
						}
						return null;
					});
				}
				return kb.Value;
			}
		}

		public IReporting Reporting
		{
			get
			{
				if (kc == null)
				{
					kc = new Lazy<IReporting>(CreateReporting);
				}
				return kc.Value;
			}
		}
		public void Dispose()
		{
			// Only jw is disposed; adapters already created stay cached in their Lazy fields.
			jw.Dispose();
		}

		/// <summary>
		/// Factories read the jw facet twice, to test it and to wrap it, and return null when it is
		/// absent.
		/// </summary>
		private INetworkData CreateNetworkData()
		{
			if (jw.NetworkData != null)
			{
				return new NetworkDataAdapter(jw.NetworkData);
			}
			return null;
		}

		private IProcessData CreateProcessData()
		{
			if (jw.ProcessData != null)
			{
				return new ProcessDataAdapter(jw.ProcessData);
			}
			return null;
		}

		private IReporting CreateReporting()
		{
			if (jw.Reporting != null)
			{
				return new ReportingAdapter(jw.Reporting);
			}
			return null;
		}

	
	}
}
