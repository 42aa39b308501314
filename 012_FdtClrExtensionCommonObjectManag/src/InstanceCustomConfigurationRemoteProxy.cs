/*
 * Proxies IInstanceCustomConfiguration by implementing the ICustomConfiguration members it
 * inherits, each as a Begin call returning an IAsyncResult and an End call taking it back, with
 * the member name passed to a base helper. Neither operation offers a cancel or progress callback
 * here.
 */
using System;
using Fdt.Dtm;
using Fdt.Dtm.AccessControl;
using Fdt.Dtm.DataAccess;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies.Internal;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class InstanceCustomConfigurationRemoteProxy : RemoteProxyBase, IInstanceCustomConfiguration
    {
        #region Constructor

        public InstanceCustomConfigurationRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        #endregion

        #region ICustomConfiguration Public Methods

        // GetAllDataInfo
        IAsyncResult ICustomConfiguration.BeginGetAllDataInfo(AsyncCallback callback, object asyncState)
        {
            // No type argument, because GetAllDataInfo sends nothing beyond callback and state.
            return InvokeBeginAsyncMethod("BeginGetAllDataInfo", callback, asyncState);
        }
        DataInfo ICustomConfiguration.EndGetAllDataInfo(IAsyncResult asyncResult)
        {
            return InvokeEndAsyncMethod<DataInfo>("EndGetAllDataInfo", asyncResult);
        }

        // EnableParameters
        IAsyncResult ICustomConfiguration.BeginEnableParameters(FdtList<IdReference> accessibleDataItemIds, AsyncCallback callback, object asyncState)
        {
            // The list of IdReference values is the only request argument.
            return InvokeBeginAsyncMethod<FdtList<IdReference>>("BeginEnableParameters", accessibleDataItemIds, callback, asyncState);
        }
        void ICustomConfiguration.EndEnableParameters(IAsyncResult asyncResult)
        {
            // Void variant, since EnableParameters yields no result.
            InvokeEndAsyncMethodVoid("EndEnableParameters", asyncResult);
        }
        #endregion
    }
}
