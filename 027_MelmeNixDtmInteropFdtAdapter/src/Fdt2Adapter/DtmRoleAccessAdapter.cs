/*
 * Presents the jw-like kj role-access object through IDtmRoleAccess. Compared with the proxy role
 * access, it also offers the Functions and CommandFunction facets. Each facet is wrapped in its
 * adapter on the first read and cached in its own Lazy field. A facet missing on kj at that first
 * read stays null on every later read. Dispose forwards to kj.
 */
using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.Functions;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using System;
namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class DtmRoleAccessAdapter : IDisposable, IDtmRoleAccess
    {
        public IDeviceData DeviceData {
			get
			{
				if (kk == null)
				{
					// The DeviceDataAdapter is built once; later reads return the same instance,
					// not a fresh wrapper around kj.DeviceData.
					kk = new Lazy<IDeviceData>(delegate
					{
						if (kj.DeviceData != null)
						{
							return new DeviceDataAdapter(kj.DeviceData);
						}
						return null;
					});
				}
				return kk.Value;
			}
		}

		public IInstanceData InstanceData
		{
			get
			{
				if (kl == null)
				{
					kl = new Lazy<IInstanceData>(CreateInstanceData);
				}
				return kl.Value;
			}
		}

		public IFunction Functions
		{
			get
			{
				if (km == null)
				{
					// Functions and CommandFunction are resolved through CreateFunctions and
					// CreateCommandFunction, so kj's function facets are read only on the first
					// access.
					km = new Lazy<IFunction>(CreateFunctions);
				}
				return km.Value;
			}
		}

		public ICommandFunction CommandFunction
		{
			get
			{
				if (kn == null)
				{
					kn = new Lazy<ICommandFunction>(CreateCommandFunction);
				}
				return kn.Value;
			}
		}

		public INetworkData NetworkData
		{
			get
			{
				if (ko == null)
				{
					// NetworkData and ProcessData use inline delegates with the same
					// test-then-wrap rule as the Create methods.
					ko = new Lazy<INetworkData>(delegate
					{
						if (kj.NetworkData != null)
						{
							return new NetworkDataAdapter(kj.NetworkData);
						}
						return null;
					});
				}
				return ko.Value;
			}
		}

		public IProcessData ProcessData
		{
			get
			{
				if (kp == null)
				{
					kp = new Lazy<IProcessData>(delegate
					{
						if (kj.ProcessData != null)
						{
							return new ProcessDataAdapter(kj.ProcessData);
						}
						return null;
					});
				}
				return kp.Value;
			}
		}

		public IComparison Comparison
		{
			get
			{
				if (kq == null)
				{
					kq = new Lazy<IComparison>(CreateComparison);
				}
				return kq.Value;
			}
		}

		public IReporting Reporting
		{
			get
			{
				if (kr == null)
				{
					kr = new Lazy<IReporting>(CreateReporting);
				}
				return kr.Value;
			}
		}

		public void Dispose()
		{
			// Disposes kj only; adapters already created stay in their Lazy fields.
			kj.Dispose();
		}

		/// <summary>
		/// Lazy factories: each one checks the kj facet, wraps it in the matching adapter, or
		/// returns null, which the caller's Lazy then keeps.
		/// </summary>
		private IInstanceData CreateInstanceData()
		{
			if (kj.InstanceData != null)
			{
				return new InstanceDataAdapter(kj.InstanceData);
			}
			return null;
		}

		private IFunction CreateFunctions()
		{
			if (kj.Functions != null)
			{
				return new FunctionAdapter(kj.Functions);
			}
			return null;
		}

		private ICommandFunction CreateCommandFunction()
		{
			if (kj.CommandFunction != null)
			{
				return new CommandFunctionAdapter(kj.CommandFunction);
			}
			return null;
		}

		private IComparison CreateComparison()
		{
			if (kj.Comparison != null)
			{
				return new ComparisonAdapter(kj.Comparison);
			}
			return null;
		}

		private IReporting CreateReporting()
		{
			if (kj.Reporting != null)
			{
				return new ReportingAdapter(kj.Reporting);
			}
			return null;
		}
	}
}
