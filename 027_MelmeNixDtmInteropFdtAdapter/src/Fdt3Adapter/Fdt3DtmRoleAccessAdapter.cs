/*
 * Exposes the role interfaces of the proxy held in m_dtmProxy as adapter objects. Each role
 * property builds its adapter on first read through a Lazy field and a matching Create method.
 * That method wraps the proxy member of the same name, or yields null when the proxy member is
 * null. Later reads return the same cached adapter, or the same null. Dispose goes only to the
 * proxy.
 */
using System;
using MelmeNix.DtmInterop.FdtAdapter.AsyncPatternAdapter;
using MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter;
using Fdt.Dtm;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.Functions;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
	internal partial class Fdt3DtmRoleAccessAdapter : IDtmRoleAccess
	{
		/// <summary>
		/// Every role property has this shape. The Lazy is allocated on the first get, and its
		/// Value runs the Create method once. The result is then kept, null included, so a proxy
		/// member that was null at the first read stays reported as null.
		/// </summary>
		public IDeviceData DeviceData
		{
			get
			{
				// A Lazy built from a factory delegate also caches an exception thrown by that
				// factory, so a failing Create call fails again on every later read without
				// retrying.
				if(m_deviceData == null)
					m_deviceData = new Lazy<IDeviceData>(CreateDeviceData);
				return m_deviceData.Value;
			}
		}

		public IInstanceData InstanceData
		{
			get
			{
				if(m_instanceData == null)
					m_instanceData = new Lazy<IInstanceData>(CreateInstanceData);
				return m_instanceData.Value;
			}
		}

		public IFunction Functions
		{
			get
			{
				if(m_functions == null)
					m_functions = new Lazy<IFunction>(CreateFunctions);
				return m_functions.Value;
			}
		}

		public ICommandFunction CommandFunction
		{
			get
			{
				if(m_commandFunction == null)
					m_commandFunction = new Lazy<ICommandFunction>(CreateCommandFunction);
				return m_commandFunction.Value;
			}
		}

		public INetworkData NetworkData
		{
			get
			{
				if(m_networkData == null)
					m_networkData = new Lazy<INetworkData>(CreateNetworkData);
				return m_networkData.Value;
			}
		}

		public IProcessData ProcessData
		{
			get
			{
				if(m_processData == null)
					m_processData = new Lazy<IProcessData>(CreateProcessData);
				return m_processData.Value;
			}
		}

		public IComparison Comparison
		{
			get
			{
				if(m_comparison == null)
					m_comparison = new Lazy<IComparison>(CreateComparison);
				return m_comparison.Value;
			}
		}

		public IReporting Reporting
		{
			get
			{
				if(m_reporting == null)
					m_reporting = new Lazy<IReporting>(CreateReporting);
				return m_reporting.Value;
			}
		}

		/// <summary>
		/// Only the proxy is disposed, and the cached adapters stay in their fields. The cast
		/// throws InvalidCastException if the proxy object does not implement IDisposable.
		/// </summary>
		public void Dispose()
		{
			((IDisposable)m_dtmProxy).Dispose();
		}

		/// <summary>
		/// Each Create method reads the proxy member twice: once for the null test and once to wrap
		/// it.
		/// </summary>
		private IDeviceData CreateDeviceData()
		{
			return (m_dtmProxy.DeviceData != null) ? new Fdt3DeviceDataAdapter(m_dtmProxy.DeviceData) : null;
		}

		private IInstanceData CreateInstanceData()
		{
			return (m_dtmProxy.InstanceData != null) ? new Fdt3InstanceDataAdapter(m_dtmProxy.InstanceData) : null;
		}

		private IFunction CreateFunctions()
		{
			return (m_dtmProxy.Functions != null) ? new Fdt3FunctionAdapter(m_dtmProxy.Functions) : null;
		}

		private ICommandFunction CreateCommandFunction()
		{
			return (m_dtmProxy.CommandFunction != null) ? new Fdt3CommandFunctionAdapter(m_dtmProxy.CommandFunction) : null;
		}

		private INetworkData CreateNetworkData()
		{
			return (m_dtmProxy.NetworkData != null) ? new Fdt3NetworkDataAdapter(m_dtmProxy.NetworkData) : null;
		}

		private IProcessData CreateProcessData()
		{
			return (m_dtmProxy.ProcessData != null) ? new Fdt3ProcessDataAdapter(m_dtmProxy.ProcessData) : null;
		}

		private IComparison CreateComparison()
		{
			return (m_dtmProxy.Comparison != null) ? new Fdt3ComparisonAdapter(m_dtmProxy.Comparison) : null;
		}

		private IReporting CreateReporting()
		{
			return (m_dtmProxy.Reporting != null) ? new Fdt3ReportingAdapter(m_dtmProxy.Reporting) : null;
		}
	}
}
