using Fdt.ClrExtension.Common.Messages.PassThroughInvocation;

namespace Fdt.ClrExtension.Common.ObjectManagement.PassThroughInvocation
{
    /// <summary>
    /// Runs in the table that received a passed-through call: it offers the proxies of the result's
    /// object references as local objects under the same references, so its caller can use them.
    /// </summary>
    internal class PassThroughResultHandler
    {
        private readonly ManagedObjectTable _managedObjectTable;

        public PassThroughResultHandler(ManagedObjectTable managedObjectTable)
        {
            _managedObjectTable = managedObjectTable;
        }

        public void Hanlde(PassThroughResult passThroughResult)
        {
            foreach (var intermediateProxy in passThroughResult.IntermediateProxies)
            {
                _managedObjectTable.AddLocalObject(intermediateProxy.Proxy, intermediateProxy.Reference);
            }
        }
    }
}
