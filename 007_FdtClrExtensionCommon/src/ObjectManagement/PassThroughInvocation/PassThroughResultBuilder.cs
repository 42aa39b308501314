using System.Collections.Generic;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.Messages.PassThroughInvocation;

namespace Fdt.ClrExtension.Common.ObjectManagement.PassThroughInvocation
{
    /// <summary>
    /// Runs in the table that forwarded a call: for every object reference in the result it takes
    /// the proxy this table holds, so the calling table can offer that proxy under the same
    /// reference.
    /// </summary>
    internal class PassThroughResultBuilder
    {
        private readonly ManagedObjectTable _managedObjectTable;

        public PassThroughResultBuilder(ManagedObjectTable managedObjectTable)
        {
            _managedObjectTable = managedObjectTable;
        }

        public PassThroughResult Build(InvokeResult result)
        {
            var intermediateProxies = new List<IntermediateProxyInfo>();
            AddIntermediateProxy(result.ReturnValue, intermediateProxies);
            if (result.ByRefParameters != null)
            {
                foreach (var carrier in result.ByRefParameters)
                {
                    AddIntermediateProxy(carrier, intermediateProxies);
                }
            }

            return new PassThroughResult(result, intermediateProxies);
        }

        private void AddIntermediateProxy(ParameterCarrier carrier, List<IntermediateProxyInfo> intermediateProxies)
        {
            if (carrier == null || !carrier.IsObjectReference)
            {
                return;
            }

            var reference = carrier.ResolveObjectReference();
            var proxy = _managedObjectTable.GetOrAddRemoteObject(reference);
            intermediateProxies.Add(new IntermediateProxyInfo(reference, proxy));
        }
    }
}
