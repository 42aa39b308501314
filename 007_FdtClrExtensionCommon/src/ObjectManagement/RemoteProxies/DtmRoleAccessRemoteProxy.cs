/*
 * Forwards the IDtmRoleAccess view of a remote DTM: eight data and function properties, each read
 * by member name through InvokePropertyGet, plus Dispose. It derives from RemoteProxyBase rather
 * than RootRemoteProxy and declares no events, so it has no subscriber fields or keep-alive calls.
 */
using System;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Dtm;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.Functions;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Dtm.Ui;
using Fdt.Frame;
using Fdt.Frame.Storage;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    class DtmRoleAccessRemoteProxy : RemoteProxyBase, IDtmRoleAccess
    {
        public DtmRoleAccessRemoteProxy(Messages.ObjectReference objectReference, 
            IManagedObjectTable managedObjectTable, 
            IGenericInvocation remoteInvocation):base(objectReference, 
            managedObjectTable, 
            remoteInvocation)
        {
        }


        #region IDtmRoleAccess Members

        /// <summary>
        /// Uses the same remote names as the matching IDtm properties, but the request goes to this
        /// role-access object rather than to the DTM proxy.
        /// </summary>
        IDeviceData IDtmRoleAccess.DeviceData
        {
            get { return InvokePropertyGet<IDeviceData>("DeviceData"); }
        }


        IInstanceData IDtmRoleAccess.InstanceData
        {
            get { return InvokePropertyGet<IInstanceData>("InstanceData"); }
        }

        IFunction IDtmRoleAccess.Functions
        {
            get { return InvokePropertyGet<IFunction>("Functions"); }
        }

        ICommandFunction IDtmRoleAccess.CommandFunction
        {
            get { return InvokePropertyGet<ICommandFunction>("CommandFunction"); }
        }

        INetworkData IDtmRoleAccess.NetworkData
        {
            get { return InvokePropertyGet<INetworkData>("NetworkData"); }
        }

        IProcessData IDtmRoleAccess.ProcessData
        {
            get { return InvokePropertyGet<IProcessData>("ProcessData"); }
        }

        IComparison IDtmRoleAccess.Comparison
        {
            get { return InvokePropertyGet<IComparison>("Comparison"); }
        }

        IReporting IDtmRoleAccess.Reporting
        {
            get { return InvokePropertyGet<IReporting>("Reporting"); }
        }

        /// <summary>
        /// Dispose is forwarded as a synchronous remote call named "Dispose"; this method releases
        /// nothing locally.
        /// </summary>
        void IDisposable.Dispose()
        {
            InvokeSynchroneousMethodVoid("Dispose");
        }

        #endregion
    }
}
