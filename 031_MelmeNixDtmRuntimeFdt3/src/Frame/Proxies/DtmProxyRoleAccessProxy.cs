/*
 * Wraps a DTM role access object so clients see it through the frame's IDtmProxyRoleAccess
 * interface. Each property returns the matching object of the wrapped instance unchanged, and
 * Dispose disposes the wrapped instance and drops the reference.
 */
using Fdt.Dtm;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Frame;
using System;

namespace MelmeNix.DtmRuntime.Fdt3.Frame.Proxies
{
    internal class DtmProxyRoleAccessProxy : IDisposable, IDtmProxyRoleAccess
    {
        /// <summary>
        /// reference to real interface
        /// </summary>
        private IDtmRoleAccess m_RealInterface;

        public DtmProxyRoleAccessProxy(IDtmRoleAccess _dtmProxy)
        {
            m_RealInterface = _dtmProxy;
        }

        /// <summary>
        /// The cast requires the wrapped object to implement IDisposable. Afterwards the field is
        /// null, so any property getter or a second Dispose throws NullReferenceException.
        /// </summary>
        public void Dispose()
        {
            ((IDisposable)m_RealInterface).Dispose();
            m_RealInterface = null;
        }



        #region IDtmProxyRoleAccess Members

        public IDeviceData DeviceData
        {
            get { return m_RealInterface.DeviceData; }
        }

        public IInstanceData InstanceData
        {
            get { return m_RealInterface.InstanceData; }
        }

        public INetworkData NetworkData
        {
            get { return m_RealInterface.NetworkData; }
        }

        public IProcessData ProcessData
        {
            get { return m_RealInterface.ProcessData; }
        }

        public IComparison Comparison
        {
            get { return m_RealInterface.Comparison; }
        }

        public IReporting Reporting
        {
            get { return m_RealInterface.Reporting; }
        }

        #endregion
    }
}
