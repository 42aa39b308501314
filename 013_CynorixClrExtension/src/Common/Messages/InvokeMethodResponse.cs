/*
 * A response holding one invocation result; its binary save and load pass straight on to that
 * result and do nothing when it is null.
 */
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  [DataContract]
  public class InvokeMethodResponse : TransporterResponse, IBinaryProvider
  {
    [DataMember]
    public InvokeResult InvokeResult { get; set; }

    void IBinaryProvider.SaveBinary(IBinaryManager manager)
    {
      if (InvokeResult != null)
      {
        ((IBinaryProvider)InvokeResult).SaveBinary(manager);
      }
    }

    void IBinaryProvider.LoadBinary(IBinaryManager manager)
    {
      if (InvokeResult != null)
      {
        ((IBinaryProvider)InvokeResult).LoadBinary(manager);
      }
    }
  }
}
