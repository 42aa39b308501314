namespace Fdt.ClrExtension.Common.Messages.PassThroughInvocation
{
  /// <summary>
  /// An object reference in the result of a passed-through call, with the proxy the passing table
  /// holds for it.
  /// </summary>
  public class IntermediateProxyInfo
  {
    public IntermediateProxyInfo(ObjectReference reference, object proxy)
    {
      Reference = reference;
      Proxy = proxy;
    }

    public ObjectReference Reference { get; private set; }

    public object Proxy { get; private set; }
  }
}
