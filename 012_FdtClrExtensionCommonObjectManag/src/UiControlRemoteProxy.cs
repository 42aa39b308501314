using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using System.Drawing;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    /// <summary>
    /// Forwards IUiControl calls through the generic invocation channel to the target object.
    /// </summary>
    internal class UiControlRemoteProxy : RemoteProxyBase,IUiControl
    {
        /// <summary>
        /// Unlike the other proxies, this method name starts with '#', so the target side must
        /// register it under exactly this string.
        /// </summary>
        internal const string GetControlSizeMethod = @"#GetControlSize";

        /// <summary>
        /// Initializes a new instance of the <see cref="UiControlRemoteProxy"/> class.
        /// </summary>
        /// <param name="objectReference">The object reference.</param>
        /// <param name="managedObjectTable">The managed object table.</param>
        /// <param name="remoteInvocation">The remote invocation.</param>
        public UiControlRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation) :
            base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        #region IUiControl Member

        Size IUiControl.GetControlSize()
        {
            // The Size comes back from the target and is returned as is.
            return InvokeSynchroneousMethod<Size>(GetControlSizeMethod);
        }

        #endregion
    }
}
