/*
 * Pairs an invocation result with a read-only list of intermediate proxy infos. The constructor
 * copies the given sequence, so later changes to the source don't show here.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace Fdt.ClrExtension.Common.Messages.PassThroughInvocation
{
  public class PassThroughResult
  {
    public PassThroughResult(InvokeResult result, IEnumerable<IntermediateProxyInfo> intermediateProxies)
    {
      this.Result = result;
      this.IntermediateProxies = new List<IntermediateProxyInfo>(intermediateProxies).AsReadOnly();
    }
    
    public InvokeResult Result { get; private set; }
    
    public ReadOnlyCollection<IntermediateProxyInfo> IntermediateProxies { get; private set; }
  }
}
