/*
 * Exposes one FDT 1.2.x DTM to other FDT2 DTMs through IDtmProxy and INetworkData by forwarding
 * calls to a shared Fdt2InteropDtmContainer. Construction adds a container reference and
 * subscribes to the container's change events; Dispose undoes both. The container therefore cleans
 * itself up once every proxy is disposed. Change events from the container are re-raised from the
 * proxy with the same arguments. Every member except GetDtmProxyRoleAccess throws
 * ObjectDisposedException after Dispose.
 */
using System;
using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.Network;
using Fdt.Dtm.IO;
using Fdt.Frame;
using MelmeNix.Runtime.Fdt2Runtime.Dtm;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Fdt2Runtime.Frame;

namespace MelmeNix.Runtime.FdtInterop
{
    //this interface is used by other DTMS (proxies)
    class Fdt2InteropDtmProxy: IDtmProxy, IDisposable, INetworkData
    {

        #region private members

        /// <summary>
        /// This field is null after Dispose and serves as the disposed flag that CheckNotDisposed
        /// tests.
        /// </summary>
        Fdt2InteropDtmContainer _dtmContainer;

        #endregion

        #region constructor

        public Fdt2InteropDtmProxy(Fdt2InteropDtmContainer dtmContainer)
        {
            this._dtmContainer = dtmContainer;
            // Adds a reference to the container, so the container's cleanup depends on this proxy
            // eventually calling Dispose.
            RegisterWithDtmContainer(true);
        }

        #endregion

        #region IDisposable Members

        public void Dispose()
        {
            // A second Dispose finds the field null and does nothing, so the container's count
            // drops only once per proxy.
            if (this._dtmContainer != null)
            {
                RegisterWithDtmContainer(false);
                this._dtmContainer = null;
            }
        }

        #endregion

        #region IDtmProxy Members

        public Guid DtmSystemTag
        {
            get
            {
                CheckNotDisposed();
                return this._dtmContainer.DtmSystemTag;
            }
        }

        public string DtmSystemGuiLabel
        {
            get
            {
                CheckNotDisposed();
                return this._dtmContainer.DtmSystemGuiLabel;
            }
        }
        
        public TypeInfo DtmType
        {
            get
            {
                CheckNotDisposed();
                return this._dtmContainer.DtmType;
            }   
        }

        /// <summary>
        /// InstanceData, DeviceData, HardwareInformation, Comparison, Reporting and DtmMessaging
        /// all return null. Only network data and process data are backed by the container.
        /// </summary>
        public IInstanceData InstanceData
        {
            get 
            {
                CheckNotDisposed();
                return null;
            }
        }

        public IDeviceData DeviceData
        {
            get
            {
                CheckNotDisposed();
                return null;
            }
        }

        public INetworkData NetworkData
        {
            get
            {
                CheckNotDisposed();
                // Returns the proxy itself, whose INetworkData members forward to the container.
                return this;
            }
        }

	    public IProcessData ProcessData
        {
            get
            {
                CheckNotDisposed();
                // The container creates process data lazily. It returns null when the 1.2.x DTM
                // object does not implement IDtmChannel.
                return this._dtmContainer.GetProcessData();
            }
        }

        public IHardwareInformation HardwareInformation
        {
            get
            {
                CheckNotDisposed();
                return null;
            }
        }

        public IComparison Comparison
        {
            get
            {
                CheckNotDisposed();
                return null;
            }
        }

        public IReporting Reporting
        {
            get
            {
                CheckNotDisposed();
                return null;
            }
        }

        public IPorts Ports
        {
            get
            {
                CheckNotDisposed();
                // The disposed check runs first, so a disposed proxy reports
                // ObjectDisposedException rather than NotImplementedException.
                throw new NotImplementedException();
            }
        }

        public IDtmMessaging DtmMessaging
        {
            get
            {
                CheckNotDisposed();
                return null;
            }
        }

        //currently not supported
        public IDtmProxyRoleAccess GetDtmProxyRoleAccess(Guid roleId)
        {
            throw new NotImplementedException();
        }

        #endregion

        #region INetworkData Members

        public AddressInfo GetAddressInfo(Guid protocolId)
        {
            CheckNotDisposed();
            return this._dtmContainer.GetAddressInfo(protocolId);
        }

        public void SetAddressInfo(AddressInfo deviceAddresses)
        {
            CheckNotDisposed();
            this._dtmContainer.SetAddressInfo(deviceAddresses);
        }

        public NetworkDataInfo GetNetworkDataInfo(Guid protocolId)
        {
            CheckNotDisposed();
            return this._dtmContainer.GetNetworkDataInfo(protocolId);
        }

        public void SetNetworkData(NetworkData networkData)
        {
            CheckNotDisposed();
            this._dtmContainer.SetNetworkData(networkData);
        }

        /// <summary>
        /// The getter returns a list rebuilt by the container from its stored protocols. The setter
        /// hands the value to the container unchanged.
        /// </summary>
        public FdtList<BusCategory> ActiveProtocols
        {
            get
            {
                CheckNotDisposed();
                return this._dtmContainer.GetActiveProtocols();
            }
            set
            {
                CheckNotDisposed();
                this._dtmContainer.SetActiveProtocols(value);
            }
        }
#pragma warning disable 67
        public event AddressInfoChangedEventHandler AddressInfoChanged;
        public event NetworkDataInfoChangedEventHandler NetworkDataInfoChanged;
#pragma warning restore 67

        #endregion

        #region event handling from the Dtm container

        /// <summary>
        /// Subscribed to the container's event in RegisterWithDtmContainer; it passes the same
        /// arguments on to this proxy's own subscribers.
        /// </summary>
        void InvokeAddressInfoChanged(Guid systemTag, Guid protocolid, FdtList<IdReference> changeddeviceaddresses)
        {
            var addressInfoChanged=AddressInfoChanged;

            if (addressInfoChanged != null)
            {
                addressInfoChanged(systemTag, protocolid, changeddeviceaddresses);
            }
        }

        /// <summary>
        /// Forwards network data changes the same way the address handler forwards address changes.
        /// </summary>
        void InvokeNetworkDataInfoChanged(Guid systemTag, Guid protocolid, FdtList<IdReference> changednetworkdataitems)
        {
            var networkdatainfochanged = NetworkDataInfoChanged;

            if (networkdatainfochanged != null)
            {
                networkdatainfochanged(systemTag, protocolid, changednetworkdataitems);
            }
        }
        
        #endregion

        #region private methods

        void RegisterWithDtmContainer(bool register)
        {
            if (register)
            {
                this._dtmContainer.AddReference();
                // Each subscription creates a new delegate instance. The removal below still
                // matches it because delegate equality compares target and method.
                this._dtmContainer.AddressInfoChanged += new AddressInfoChangedEventHandler(InvokeAddressInfoChanged);
                this._dtmContainer.NetworkDataInfoChanged += new NetworkDataInfoChangedEventHandler(InvokeNetworkDataInfoChanged);
            }
            else
            {
                this._dtmContainer.AddressInfoChanged -= new AddressInfoChangedEventHandler(InvokeAddressInfoChanged);
                this._dtmContainer.NetworkDataInfoChanged -= new NetworkDataInfoChangedEventHandler(InvokeNetworkDataInfoChanged);
                // The reference is released last. If this is the last proxy, the container runs
                // its cleanup inside this call.
                this._dtmContainer.ReleaseReference();
            }
        }

        /// <summary>
        /// Guards every member except GetDtmProxyRoleAccess once Dispose has cleared the container.
        /// </summary>
        void CheckNotDisposed()
        {
            if (this._dtmContainer == null)
            {
                throw new ObjectDisposedException("IDtmProxy");
            }
        }
        
        #endregion
    }
}
