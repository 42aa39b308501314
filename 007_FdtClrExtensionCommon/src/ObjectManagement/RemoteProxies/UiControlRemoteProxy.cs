/*
 * Answers IUiControl.GetControlSize with a synchronous remote call named by GetControlSizeMethod
 * and returns the Size it yields.
 */
using System.Drawing;
using Fdt.ClrExtension.Common;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class UiControlRemoteProxy : RemoteProxyBase, IUiControl
    {
        /// <summary>
        /// method name for grabbing the control size
        /// </summary>
        internal const string GetControlSizeMethod = "#GetControlSize";

        public UiControlRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
        : base(objectReference, managedObjectTable, remoteInvocation)
        {

        }

        Size IUiControl.GetControlSize()
        {
            // Unlike the other proxies here, the operation name comes from an internal constant
            // with a leading '#', so other code in the assembly can use the same string.
            return InvokeSynchroneousMethod<Size>(GetControlSizeMethod);
        }
    }
}
