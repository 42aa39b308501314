using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies;

namespace Fdt.ClrExtension.Common.ObjectManagement.Interfaces
{
    /// <summary>
    /// The objects one side offers to the other (local objects) and the proxies it holds for the
    /// objects of the other side (remote objects), by object reference.
    /// </summary>
    internal interface IManagedObjectTable
    {
        IGenericInvocation LocalInvocation { get; }

        ObjectReference AddLocalObject<TInterface>(TInterface localObject);

        TInterface GetObject<TInterface>(ObjectReference objectReference);

        object GetOrAddRemoteObject(ObjectReference reference);

        void RemoveObject(ObjectReference reference);

        ParameterCarrier WrapArgument<TArgumentType>(TArgumentType argument);

        void AddAsyncCall(AsyncResultRemoteProxy asyncCall);
    }
}
