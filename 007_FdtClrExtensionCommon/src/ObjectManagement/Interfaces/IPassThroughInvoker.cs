using System.Collections.Generic;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.Messages.PassThroughInvocation;

namespace Fdt.ClrExtension.Common.ObjectManagement.Interfaces
{
    /// <summary>
    /// Forwards a call that arrived at one table to an object that table holds only as a proxy,
    /// through the channel of the table that owns the proxy.
    /// </summary>
    internal interface IPassThroughInvoker
    {
        PassThroughResult PassThroughInvoke(ObjectReference objectReference, MethodReference method, IEnumerable<ParameterCarrier> parameterCarriers, IGenericInvocation callbackInvocation);

        void PassThroughDispose(ObjectReference objectReference);
    }
}
