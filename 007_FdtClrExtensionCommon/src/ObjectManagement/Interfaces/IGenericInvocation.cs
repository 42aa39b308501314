using System.Collections.Generic;
using Fdt.ClrExtension.Common.Messages;

namespace Fdt.ClrExtension.Common.ObjectManagement.Interfaces
{
    /// <summary>
    /// Invokes members of, and disposes, objects registered in a managed object table, on this side
    /// or, through a channel, on the other.
    /// </summary>
    internal interface IGenericInvocation
    {
        void InvokeDispose(ObjectReference target);

        InvokeResult InvokeMethod(ObjectReference target, MethodReference method, IEnumerable<ParameterCarrier> parameterCarriers);
    }
}
