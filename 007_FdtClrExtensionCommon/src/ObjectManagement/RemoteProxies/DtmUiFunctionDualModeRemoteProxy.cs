/*
 * Adds no members of its own. It marks the non-modal UI-function proxy as IDtmUiFunctionDualMode
 * and inherits every property, method and event from DtmUiFunctionNonModalRemoteProxy.
 */
using System.Diagnostics.CodeAnalysis;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Dtm.Ui;
namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    /// <summary>
    /// The chain runs DualMode, NonModal, ControlFunction, UiFunction, then RootRemoteProxy, which
    /// is why the inheritance-depth rule is suppressed here.
    /// </summary>
    [SuppressMessage("Microsoft.Maintainability", "CA1501:AvoidExcessiveInheritance", Justification="It is the real hierarchy in FDT2 specification.")]
    class DtmUiFunctionDualModeRemoteProxy : DtmUiFunctionNonModalRemoteProxy, IDtmUiFunctionDualMode
    {
        public DtmUiFunctionDualModeRemoteProxy(Messages.ObjectReference objectReference, 
            IManagedObjectTable managedObjectTable, 
            IGenericInvocation remoteInvocation):base(objectReference, 
            managedObjectTable, 
            remoteInvocation)
        {
        }
    }
}
