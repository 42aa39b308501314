/*
 * Presents an IDtm3 object, held in gs, through the IDtm interface. Each facet property builds its
 * adapter on the first read, wrapping the matching facet of gs, and stores it in a Lazy field, so
 * later reads return the same adapter instance. When gs exposes no such facet, the property yields
 * null, and that null is cached as well. Scalar properties and lifecycle calls pass straight
 * through to gs. For the Begin calls, the ProgressCallback is first converted by
 * CallbackAdapterFactory.zy. EnableCommunication is not supported and throws.
 */
using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.AccessControl;
using Fdt.Dtm.Channels;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.Functions;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Dtm.ProcessImage;
using Fdt.Frame;
using MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter;
using System;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class DtmAdapter : IDtm
    {
        /// <summary>
        /// Stores dtm without a null check, so a null dtm shows up only as a NullReferenceException
        /// when a member is first used.
        /// </summary>
        public DtmAdapter(IDtm3 dtm)
        {
			gs = dtm;
		}
		public IDtmInformation DtmInformation
		{
			get
			{
				// The Lazy is created on the first read and kept in gt, so CreateDtmInformation
				// runs at most once per Lazy. If gs.DtmInformation is null at that moment, later
				// reads keep returning null even if gs gains the facet afterwards.
				if (gt == null)
				{
					gt = new Lazy<IDtmInformation>(CreateDtmInformation);
				}
				return gt.Value;
			}
		}

		public IDtmUiMessaging DtmUiMessaging
		{
			get
			{
				if (gu == null)
				{
					gu = new Lazy<IDtmUiMessaging>(CreateDtmUiMessaging);
				}
				return gu.Value;
			}
		}

		public IHardwareInformation HardwareInformation
		{
			get
			{
				if (gv == null)
				{
					// Same pattern inline: gs.HardwareInformation is read once to test and once to
					// wrap, and the resulting adapter or null is fixed from then on.
					gv = new Lazy<IHardwareInformation>(delegate
					{
						if (gs.HardwareInformation != null)
						{
							return new HardwareInformationAdapter(gs.HardwareInformation);
						}
						return null;
					});
				}
				return gv.Value;
			}
		}

		public IOnlineOperation OnlineOperations
		{
			get
			{
				if (gw == null)
				{
					// OnlineOperations, Channels, InstanceData and the other facets that use a
					// Create method follow the DtmInformation pattern; their null check lives in
					// that method.
					gw = new Lazy<IOnlineOperation>(CreateOnlineOperations);
				}
				return gw.Value;
			}
		}

		public IChannels Channels
		{
			get
			{
				if (gx == null)
				{
					gx = new Lazy<IChannels>(CreateChannels);
				}
				return gx.Value;
			}
		}

		public IDeviceData DeviceData
		{
			get
			{
				if (gy == null)
				{
					gy = new Lazy<IDeviceData>(delegate
					{
						if (gs.DeviceData != null)
						{
							return new DeviceDataAdapter(gs.DeviceData);
						}
						return null;
					});
				}
				return gy.Value;
			}
		}

		public IInstanceData InstanceData
		{
			get
			{
				if (gz == null)
				{
					gz = new Lazy<IInstanceData>(CreateInstanceData);
				}
				return gz.Value;
			}
		}

		public IFunction Functions
		{
			get
			{
				if (ha == null)
				{
					// Functions and CommandFunction wrap the function facets of gs the same way; a
					// missing facet on gs gives a cached null rather than an empty adapter.
					ha = new Lazy<IFunction>(delegate
					{
						if (gs.Functions != null)
						{
							return new FunctionAdapter(gs.Functions);
						}
						return null;
					});
				}
				return ha.Value;
			}
		}

		public ICommandFunction CommandFunction
		{
			get
			{
				if (hb == null)
				{
					hb = new Lazy<ICommandFunction>(delegate
					{
						if (gs.CommandFunction != null)
						{
							return new CommandFunctionAdapter(gs.CommandFunction);
						}
						return null;
					});
				}
				return hb.Value;
			}
		}

		public INetworkData NetworkData
		{
			get
			{
				if (hc == null)
				{
					hc = new Lazy<INetworkData>(CreateNetworkData);
				}
				return hc.Value;
			}
		}

		public IProcessData ProcessData
		{
			get
			{
				if (hd == null)
				{
					hd = new Lazy<IProcessData>(CreateProcessData);
				}
				return hd.Value;
			}
		}

		public IProcessImage ProcessImage
		{
			get
			{
				if (he == null)
				{
					he = new Lazy<IProcessImage>(CreateProcessImage);
				}
				return he.Value;
			}
		}

		public IChildDtmEvents ChildDtmEvents
		{
			get
			{
				if (hf == null)
				{
					hf = new Lazy<IChildDtmEvents>(delegate
					{
						if (gs.ChildDtmEvents != null)
						{
							return new ChildDtmEventsAdapter(gs.ChildDtmEvents);
						}
						return null;
					});
				}
				return hf.Value;
			}
		}

		public IComparison Comparison
		{
			get
			{
				if (hg == null)
				{
					hg = new Lazy<IComparison>(CreateComparison);
				}
				return hg.Value;
			}
		}

		public IReporting Reporting
		{
			get
			{
				if (hh == null)
				{
					hh = new Lazy<IReporting>(delegate
					{
						if (gs.Reporting != null)
						{
							return new ReportingAdapter(gs.Reporting);
						}
						return null;
					});
				}
				return hh.Value;
			}
		}

		public INetworkInfoValidation NetworkInfoValidation
		{
			get
			{
				if (hi == null)
				{
					hi = new Lazy<INetworkInfoValidation>(delegate
					{
						if (gs.NetworkInfoValidation != null)
						{
							return new NetworkInfoValidationAdapter(gs.NetworkInfoValidation);
						}
						return null;
					});
				}
				return hi.Value;
			}
		}

		public IPorts Ports
		{
			get
			{
				if (hj == null)
				{
					hj = new Lazy<IPorts>(CreatePorts);
				}
				return hj.Value;
			}
		}

		public IDtmMessaging DtmMessaging
		{
			get
			{
				if (hk == null)
				{
					hk = new Lazy<IDtmMessaging>(delegate
					{
						if (gs.DtmMessaging != null)
						{
							return new DtmMessagingAdapter(gs.DtmMessaging);
						}
						return null;
					});
				}
				return hk.Value;
			}
		}

		public IInstanceCustomConfiguration InstanceCustomConfiguration
		{
			get
			{
				if (hl == null)
				{
					hl = new Lazy<IInstanceCustomConfiguration>(CreateInstanceCustomConfiguration);
				}
				return hl.Value;
			}
		}

		public IDeviceCustomConfiguration DeviceCustomConfiguration
		{
			get
			{
				if (hm == null)
				{
					hm = new Lazy<IDeviceCustomConfiguration>(delegate
					{
						if (gs.DeviceCustomConfiguration != null)
						{
							return new DeviceCustomConfigurationAdapter(gs.DeviceCustomConfiguration);
						}
						return null;
					});
				}
				return hm.Value;
			}
		}

		/// <summary>
		/// These scalar members are not cached: each read goes to gs, and setting DtmSystemGuiLabel
		/// writes through to gs immediately.
		/// </summary>
		public Version FdtVersion => gs.FdtVersion;

		public Guid DtmSystemTag => gs.DtmSystemTag;

		public string DtmSystemGuiLabel
		{
			get
			{
				return gs.DtmSystemGuiLabel;
			}
			set
			{
				gs.DtmSystemGuiLabel = value;
			}
		}
		/// <summary>
		/// Converts the trace level of gs with DataMapper.MapValue on every read, so a change of
		/// level on gs is seen at once.
		/// </summary>
		public TraceEventType TraceLevel => DataMapper.MapValue<TraceEventType>(gs.TraceLevel);

		/// <summary>
		/// Invokes the hq delegate with the tag and flag when one is attached; with nothing
		/// attached the call does nothing.
		/// </summary>
		private void RaiseHandler(Guid dtmSystemTag, bool value)
		{
			if (hq != null)
			{
				hq(dtmSystemTag, value);
			}
		}
		/// <summary>
		/// Only the progress callback is converted; asyncCallback and state go through unchanged.
		/// The returned IAsyncResult therefore comes from gs and must be passed back to
		/// EndConfiguration, which hands it to gs.
		/// </summary>
		public IAsyncResult BeginConfiguration(ProgressCallback progressCallback, AsyncCallback asyncCallback, object state)
		{
			return gs.BeginConfiguration(CallbackAdapterFactory.zy(progressCallback), asyncCallback, state);
		}

		public void EndConfiguration(IAsyncResult asyncResult)
		{
			gs.EndConfiguration(asyncResult);
		}

		public void Run()
		{
			gs.Run();
		}

		public void EnableCommunication(ICommunicationChannelProxy communicationChannel, ConnectMode connectMode)
		{
			// Always throws NotSupportedException. DisableCommunication and
			// BeginStopCommunication, by contrast, do forward to gs.
			throw new NotSupportedException();
		}

		public void DisableCommunication()
		{
			gs.DisableCommunication();
		}

		public IAsyncResult BeginStopCommunication(ProgressCallback progressCallback, AsyncCallback asyncCallback, object state)
		{
			return gs.BeginStopCommunication(CallbackAdapterFactory.zy(progressCallback), asyncCallback, state);
		}

		public void EndStopCommunication(IAsyncResult asyncResult)
		{
			gs.EndStopCommunication(asyncResult);
		}

		/// <summary>
		/// force is forwarded unchanged along with the converted progress callback; EndRelease must
		/// receive the IAsyncResult that this call returns.
		/// </summary>
		public IAsyncResult BeginRelease(bool force, ProgressCallback progressCallback, AsyncCallback asyncCallback, object state)
		{
			return gs.BeginRelease(force, CallbackAdapterFactory.zy(progressCallback), asyncCallback, state);
		}

		public void EndRelease(IAsyncResult asyncResult)
		{
			gs.EndRelease(asyncResult);
		}

		public IDtmRoleAccess GetDtmRoleAccess(Guid roleId)
		{
			// Unlike the facet properties, this result is neither cached nor tested for null. Each
			// call builds a new DtmRoleAccessAdapter around whatever gs returns for roleId.
			return new DtmRoleAccessAdapter(gs.GetDtmRoleAccess(roleId));
		}
		/// <summary>
		/// Lazy factories: each one reads the gs property twice, once to test it and once to wrap
		/// it, and returns null when the facet is absent.
		/// </summary>
		private IDtmInformation CreateDtmInformation()
		{
			if (gs.DtmInformation != null)
			{
				return new DtmInformationAdapter(gs.DtmInformation);
			}
			return null;
		}

		private IDtmUiMessaging CreateDtmUiMessaging()
		{
			if (gs.DtmUiMessaging != null)
			{
				return new DtmUiMessagingAdapter(gs.DtmUiMessaging);
			}
			return null;
		}

		private IOnlineOperation CreateOnlineOperations()
		{
			if (gs.OnlineOperations != null)
			{
				return new OnlineOperationAdapter(gs.OnlineOperations);
			}
			return null;
		}

		private IChannels CreateChannels()
		{
			if (gs.Channels != null)
			{
				return new ChannelsAdapter(gs.Channels);
			}
			return null;
		}

		private IInstanceData CreateInstanceData()
		{
			if (gs.InstanceData != null)
			{
				return new InstanceDataAdapter(gs.InstanceData);
			}
			return null;
		}

		private INetworkData CreateNetworkData()
		{
			if (gs.NetworkData != null)
			{
				return new NetworkDataAdapter(gs.NetworkData);
			}
			return null;
		}

		private IProcessData CreateProcessData()
		{
			if (gs.ProcessData != null)
			{
				return new ProcessDataAdapter(gs.ProcessData);
			}
			return null;
		}

		private IProcessImage CreateProcessImage()
		{
			if (gs.ProcessImage != null)
			{
				return new ProcessImageAdapter(gs.ProcessImage);
			}
			return null;
		}

		private IComparison CreateComparison()
		{
			if (gs.Comparison != null)
			{
				return new ComparisonAdapter(gs.Comparison);
			}
			return null;
		}

		private IPorts CreatePorts()
		{
			if (gs.Ports != null)
			{
				return new PortsAdapter(gs.Ports);
			}
			return null;
		}

		private IInstanceCustomConfiguration CreateInstanceCustomConfiguration()
		{
			if (gs.InstanceCustomConfiguration != null)
			{
				return new InstanceCustomConfigurationAdapter(gs.InstanceCustomConfiguration);
			}
			return null;
		}

    }
}
