/*
 * Exposes a frame object through IFrame; every property getter passes its own name and expected
 * type to InvokePropertyGet and returns the result, with no fields or caching in this class.
 */
using System;
using Fdt.Frame;
using Fdt.Frame.Ui;
using Fdt.Dtm.Functions;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies.Internal;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class FrameRemoteProxy : RemoteProxyBase, IFrame
    {
        #region Constructor

        public FrameRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        #endregion

        #region IFrame Public Properties

        /// <summary>
        /// Every read repeats the call, so two reads of FrameUi make two invocations.
        /// </summary>
        IFrameUi IFrame.FrameUi
        {
            get { return InvokePropertyGet<IFrameUi>("FrameUi"); }
        }

        ITopology IFrame.Topology
        {
            get { return InvokePropertyGet<ITopology>("Topology"); }
        }

        ITrace IFrame.Trace
        {
            get { return InvokePropertyGet<ITrace>("Trace"); }
        }

        IAuditTrail IFrame.AuditTrail
        {
            get { return InvokePropertyGet<IAuditTrail>("AuditTrail"); }
        }

        IProcessImageValidation IFrame.ProcessImageValidation
        {
            get { return InvokePropertyGet<IProcessImageValidation>("ProcessImageValidation"); }
        }

        IPhysicalTopology IFrame.PhysicalTopology
        {
            get { return InvokePropertyGet<IPhysicalTopology>("PhysicalTopology"); }
        }

        Version IFrame.FdtVersion
        {
            // FdtVersion comes back as System.Version, the only property here that is not an
            // interface type.
            get { return InvokePropertyGet<Version>("FdtVersion"); }
        }

        #endregion
    }
}
