/*
 * Adds the control calls to a UI-function proxy by forwarding CreateControl and ControlLoaded to
 * the remote object by name.
 */
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Dtm.Ui;
namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    class DtmUiControlFunctionRemoteProxy : DtmUiFunctionRemoteProxy, IDtmUiControlFunction
    {
        public DtmUiControlFunctionRemoteProxy(Messages.ObjectReference objectReference, 
            IManagedObjectTable managedObjectTable, 
            IGenericInvocation remoteInvocation):base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        #region IDtmUiControlFunction Members

        /// <summary>
        /// Requests the result typed as IUiControl but returns it as object. These two members are
        /// public, not explicit implementations, so they can also be called on the proxy type.
        /// </summary>
        public object CreateControl()
        {
            return InvokeSynchroneousMethod<IUiControl>("CreateControl");
        }

        public void ControlLoaded()
        {
            InvokeSynchroneousMethodVoid("ControlLoaded");
        }

        #endregion
    }
}
