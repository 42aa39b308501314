/*
 * Presents the frame object in m_fdt3Frame through IFrame. Each service property creates its
 * adapter on first read via a Lazy field and the matching Create method. That method wraps the
 * frame's member of the same name, or returns null when that member is null. The result, null or
 * not, is cached from then on. FdtVersion is not cached and is read from the wrapped frame on
 * every access.
 */
using System;
using MelmeNix.DtmInterop.FdtAdapter.AsyncPatternAdapter;
using MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter;
using MelmeNix.DtmInterop.FdtAdapter.ProxyAdapters.FrameProxyAdapter;
using Fdt.Frame;
using Fdt.Frame.Storage;
using Fdt.Frame.Ui;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
	internal partial class Fdt3FrameAdapter : IFrame
	{
		/// <summary>
		/// The Lazy is built on the first get. Its Value is computed once, so even a null adapter
		/// is returned unchanged on every later read.
		/// </summary>
		public IFrameUi FrameUi
		{
			get
			{
				if(m_frameUi == null)
					m_frameUi = new Lazy<IFrameUi>(CreateFrameUi);
				return m_frameUi.Value;
			}
		}

		public ITopology Topology
		{
			get
			{
				if(m_topology == null)
					m_topology = new Lazy<ITopology>(CreateTopology);
				return m_topology.Value;
			}
		}

		public ITrace Trace
		{
			get
			{
				if(m_trace == null)
					m_trace = new Lazy<ITrace>(CreateTrace);
				return m_trace.Value;
			}
		}

		public IAuditTrail AuditTrail
		{
			get
			{
				// A factory exception is cached by the Lazy as well, so every later read rethrows
				// it instead of calling CreateAuditTrail again.
				if(m_auditTrail == null)
					m_auditTrail = new Lazy<IAuditTrail>(CreateAuditTrail);
				return m_auditTrail.Value;
			}
		}

		public IProcessImageValidation ProcessImageValidation
		{
			get
			{
				if(m_processImageValidation == null)
					m_processImageValidation = new Lazy<IProcessImageValidation>(CreateProcessImageValidation);
				return m_processImageValidation.Value;
			}
		}

		public IPhysicalTopology PhysicalTopology
		{
			get
			{
				if(m_physicalTopology == null)
					m_physicalTopology = new Lazy<IPhysicalTopology>(CreatePhysicalTopology);
				return m_physicalTopology.Value;
			}
		}

		public Version FdtVersion
		{
			get
			{
				return m_fdt3Frame.FdtVersion;
			}
		}

		/// <summary>
		/// A null FrameUi on the wrapped frame gives a null IFrameUi rather than an adapter around
		/// null.
		/// </summary>
		private IFrameUi CreateFrameUi()
		{
			return (m_fdt3Frame.FrameUi != null) ? new Fdt3FrameUiAdapter(m_fdt3Frame.FrameUi) : null;
		}

		private ITopology CreateTopology()
		{
			return (m_fdt3Frame.Topology != null) ? new Fdt3TopologyAdapter(m_fdt3Frame.Topology) : null;
		}

		private ITrace CreateTrace()
		{
			return (m_fdt3Frame.Trace != null) ? new Fdt3TraceAdapter(m_fdt3Frame.Trace) : null;
		}

		private IAuditTrail CreateAuditTrail()
		{
			return (m_fdt3Frame.AuditTrail != null) ? new Fdt3AuditTrailAdapter(m_fdt3Frame.AuditTrail) : null;
		}

		private IProcessImageValidation CreateProcessImageValidation()
		{
			return (m_fdt3Frame.ProcessImageValidation != null) ? new Fdt3ProcessImageValidationAdapter(m_fdt3Frame.ProcessImageValidation) : null;
		}

		private IPhysicalTopology CreatePhysicalTopology()
		{
			return (m_fdt3Frame.PhysicalTopology != null) ? new Fdt3PhysicalTopologyAdapter(m_fdt3Frame.PhysicalTopology) : null;
		}
	}
}
