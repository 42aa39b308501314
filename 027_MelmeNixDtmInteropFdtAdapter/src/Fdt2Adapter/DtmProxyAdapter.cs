/*
 * Presents the jd proxy object through IDtmProxy. DtmSystemTag and DtmSystemGuiLabel are read-only
 * and read live from jd. Each data facet is wrapped in its adapter on the first read and cached in
 * its own Lazy field. A facet that jd lacks at that moment is cached as null for good. Role access
 * is not cached: GetDtmProxyRoleAccess builds a new DtmProxyRoleAccessAdapter on every call.
 * Dispose forwards only to jd and leaves the cached adapters in their fields.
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
    internal partial class DtmProxyAdapter : IDisposable, IDtmProxy
    {
		/// <summary>
		/// No setter here, unlike DtmAdapter: the label can be read through the proxy but not
		/// changed.
		/// </summary>
		public Guid DtmSystemTag => jd.DtmSystemTag;

		public string DtmSystemGuiLabel => jd.DtmSystemGuiLabel;

		public IInstanceData InstanceData
		{
			get
			{
				if (je == null)
				{
					// Factory methods such as CreateInstanceData and the inline delegates below
					// behave the same way: the null test runs once, on the first Value read.
					je = new Lazy<IInstanceData>(CreateInstanceData);
				}
				return je.Value;
			}
		}

		public IDeviceData DeviceData
		{
			get
			{
				if (jf == null)
				{
					jf = new Lazy<IDeviceData>(delegate
					{
						if (jd.DeviceData != null)
						{
							return new DeviceDataAdapter(jd.DeviceData);
						}
						return null;
					});
				}
				return jf.Value;
			}
		}

		public INetworkData NetworkData
		{
			get
			{
				if (jg == null)
				{
					jg = new Lazy<INetworkData>(delegate
					{
						if (jd.NetworkData != null)
						{
							return new NetworkDataAdapter(jd.NetworkData);
						}
						return null;
					});
				}
				return jg.Value;
			}
		}

		public IProcessData ProcessData
		{
			get
			{
				if (jh == null)
				{
					jh = new Lazy<IProcessData>(CreateProcessData);
				}
				return jh.Value;
			}
		}

		public IHardwareInformation HardwareInformation
		{
			get
			{
				if (ji == null)
				{
					ji = new Lazy<IHardwareInformation>(delegate
					{
						if (jd.HardwareInformation != null)
						{
							return new HardwareInformationAdapter(jd.HardwareInformation);
						}
						return null;
					});
				}
				return ji.Value;
			}
		}

		public IComparison Comparison
		{
			get
			{
				if (jj == null)
				{
					jj = new Lazy<IComparison>(CreateComparison);
				}
				return jj.Value;
			}
		}

		public IReporting Reporting
		{
			get
			{
				if (jk == null)
				{
					jk = new Lazy<IReporting>(CreateReporting);
				}
				return jk.Value;
			}
		}

		public IPorts Ports
		{
			get
			{
				if (jl == null)
				{
					jl = new Lazy<IPorts>(CreatePorts);
				}
				return jl.Value;
			}
		}

		public IDtmMessaging DtmMessaging
		{
			get
			{
				if (jm == null)
				{
					jm = new Lazy<IDtmMessaging>(delegate
					{
						if (jd.DtmMessaging != null)
						{
							return new DtmMessagingAdapter(jd.DtmMessaging);
						}
						return null;
					});
				}
				return jm.Value;
			}
		}

		public IDtmProxyRoleAccess GetDtmProxyRoleAccess(Guid roleId)
		{
			// A new adapter is built on each call around jd's result for roleId, without a null
			// check; callers that dispose it dispose the wrapped role access too.
			return new DtmProxyRoleAccessAdapter(jd.GetDtmProxyRoleAccess(roleId));
		}
		public void Dispose()
		{
			// Disposes jd only. Adapters already handed out still wrap facets of the disposed
			// object.
			jd.Dispose();
		}

		/// <summary>
		/// Lazy factories: each one tests the jd facet and wraps it, or returns null, which the
		/// Lazy then caches.
		/// </summary>
		private IInstanceData CreateInstanceData()
		{
			if (jd.InstanceData != null)
			{
				return new InstanceDataAdapter(jd.InstanceData);
			}
			return null;
		}

		private IProcessData CreateProcessData()
		{
			if (jd.ProcessData != null)
			{
				return new ProcessDataAdapter(jd.ProcessData);
			}
			return null;
		}

		private IComparison CreateComparison()
		{
			if (jd.Comparison != null)
			{
				return new ComparisonAdapter(jd.Comparison);
			}
			return null;
		}

		private IReporting CreateReporting()
		{
			if (jd.Reporting != null)
			{
				return new ReportingAdapter(jd.Reporting);
			}
			return null;
		}

		private IPorts CreatePorts()
		{
			if (jd.Ports != null)
			{
				return new PortsAdapter(jd.Ports);
			}
			return null;
		}
	
	}
}
