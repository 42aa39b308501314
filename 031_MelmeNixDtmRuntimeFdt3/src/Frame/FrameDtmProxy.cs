using Fdt.Dtm;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Frame;
using MelmeNix.DtmRuntime.Fdt3.Frame.Proxies;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities;
using System;
using TypeInfo = Fdt.Dtm.TypeInfo;


namespace MelmeNix.DtmRuntime.Fdt3.Frame
{
    /// <summary>
    /// Class to connect the FDT interface of a DTM via a Facade to the runtime and provide it to clients
    /// This Proxy class Provides pure FDT DTM Interfaces to the client
    /// </summary>
    internal class FrameDtmProxy : IDisposable, IDtmProxy
    {
        private readonly ReferenceHolder m_ReferenceHolder;
        NetworkDataProxy dtmNetworkData = null;

        /// <summary>
        /// the real dtm runtime proxy object
        /// </summary>
        private IDtmContainerFdt3 m_realDtm;

        /// <summary>
        /// The reference holder is tied to this proxy, and the handler id only labels it.
        /// </summary>
        public FrameDtmProxy(IDtmContainerFdt3 realDTM, Guid handlerUid)
        {
            m_realDtm = realDTM;
            // Create reference holder to increment reference count only when total number alive objects change
            m_ReferenceHolder = new ReferenceHolder(m_realDtm.DtmReferences, this, "FrameDtmProxy: handler:" + handlerUid);
        }

        #region IDtmProxy Member

        public Guid DtmSystemTag => m_realDtm.SystemTag;

        public string DtmSystemGuiLabel => m_realDtm.DtmTag;

        /// <summary>
        /// Assumes the device type info also implements ITypeInfoProviderFdt3; otherwise the cast
        /// throws.
        /// </summary>
        public TypeInfo DtmType => ((ITypeInfoProviderFdt3)m_realDtm.DtmData.DeviceTypeInfo).Fdt3TypeInfo;

        /// <summary>
        /// Object, which manage the current instance overhead information.
        /// </summary>
        public IInstanceData InstanceData => m_realDtm.Dtm?.InstanceData;

        /// <summary>
        /// Object, which manage all device driver overhead data.
        /// </summary>
        public IDeviceData DeviceData => m_realDtm.Dtm?.DeviceData;

        /// <summary>
        /// Object, which manage all network driver overhead data
        /// </summary>
        public INetworkData NetworkData
        {
            // Created lazily and cached, only once the DTM exposes network data; until then this
            // returns null, and later calls reuse the same proxy so client event subscriptions
            // stay on one object.
            get
            {
                if (dtmNetworkData == null && m_realDtm.Dtm?.NetworkData != null)
                {
                    dtmNetworkData = new NetworkDataProxy(m_realDtm);
                }

                return dtmNetworkData;
            }
        }

        /// <summary>
        /// Object with methods for the data transfer between DTM instance and application for non-accessible parameters 
        /// from application perspective.
        /// </summary>
        public IProcessData ProcessData => m_realDtm.Dtm?.ProcessData;

        /// <summary>
        /// Object, which comprises generic information about the embedded DTM hardware and software.
        /// </summary>
        public IHardwareInformation HardwareInformation => m_realDtm.Dtm?.HardwareInformation;

        /// <summary>
        /// Object which comprises methods in order to provide functionality for 
        /// comparison between instance data and device data.
        /// </summary>
        public IComparison Comparison => m_realDtm.Dtm?.Comparison;

        /// <summary>
        /// Object which comprises methods to provide functionality for DTM reporting
        /// </summary>
        public IReporting Reporting => m_realDtm.Dtm?.Reporting;

        /// <summary>
        /// Object, which manage port and type definitions as well as all port parameter
        /// </summary>
        public IPorts Ports => m_realDtm.Dtm?.Ports;

        /// <summary>
        /// Object to provide methods in order to trigger activities of relevant instances
        /// </summary>
        public IDtmMessaging DtmMessaging => m_realDtm.Dtm?.DtmMessaging;

        /// <summary>
        /// Get proxy interface for a DTM role
        /// </summary>
        /// <param name="roleIid">ID of the role</param>
        /// <returns>role related interface which can be used to exchange data with a DTM instance</returns>
        public IDtmProxyRoleAccess GetDtmProxyRoleAccess(Guid roleIid)
        {
            // Null while the DTM object is unavailable; each call otherwise returns a new wrapper
            // the caller owns and should dispose.
            IDtm3 dtm = m_realDtm.Dtm;
            return dtm is null
                ? (IDtmProxyRoleAccess)null
                : new DtmProxyRoleAccessProxy(dtm.GetDtmRoleAccess(roleIid));
        }
        #endregion

        #region IDisposable Member
        /// <summary>
        /// Network data goes first because unhooking its events still needs the DTM reference
        /// cleared below.
        /// </summary>
        public void Dispose()
        {
            // dispose network data (they need call back to Dtm)
            if (dtmNetworkData != null)
            {
                dtmNetworkData.ParentProxyDisposed();
                dtmNetworkData = null;
            }
    
            // Guards repeated Dispose calls so the reference holder is released only once.
            if (m_realDtm != null)
            {
                m_ReferenceHolder.Dispose();
                m_realDtm = null;
            }
        }
        #endregion
    }
}
