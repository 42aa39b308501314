/*
 * Marks a control-function proxy as IDtmUiFunctionModal and adds no members. CreateControl,
 * ControlLoaded and the init and close calls all come from its base classes.
 */
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Dtm.Ui;
namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    class DtmUiFunctionModalRemoteProxy : DtmUiControlFunctionRemoteProxy, IDtmUiFunctionModal
    {
        public DtmUiFunctionModalRemoteProxy(Messages.ObjectReference objectReference, 
            IManagedObjectTable managedObjectTable, 
            IGenericInvocation remoteInvocation):base(objectReference, managedObjectTable, remoteInvocation)
        {
        }
    }
}
