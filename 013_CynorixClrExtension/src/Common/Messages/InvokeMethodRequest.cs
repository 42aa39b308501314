/*
 * Asks for a member call by sending a target reference, a method reference and the parameter
 * carriers in the contract data, while the carriers' binary data travels apart through an
 * IBinaryManager. SaveBinary and LoadBinary walk the same list in the same order and skip the same
 * null entries, so both passes meet the carriers in matching sequence.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  /// <summary>
  /// Invokes a member of an object registered on the other side.
  /// </summary>
  [DataContract]
  public class InvokeMethodRequest : TransporterRequest, IBinaryProvider
  {
    public InvokeMethodRequest(ObjectReference target, MethodReference method, IEnumerable<ParameterCarrier> parameterCarriers)
    {
      Target = target;
      Method = method;
      // Copies the caller's sequence so that later changes to it do not reach the message; a null
      // sequence stays null rather than becoming an empty list.
      ParameterCarriers = parameterCarriers != null ? new List<ParameterCarrier>(parameterCarriers) : null;
    }

    [DataMember]
    public ObjectReference Target { get; private set; }

    [DataMember]
    public MethodReference Method { get; private set; }

    [DataMember]
    public List<ParameterCarrier> ParameterCarriers { get; private set; }

    void IBinaryProvider.SaveBinary(IBinaryManager manager)
    {
      if (ParameterCarriers != null)
      {
        // The foreach casts each element to IBinaryProvider; null entries are skipped, not
        // counted.
        foreach (IBinaryProvider carrier in ParameterCarriers)
        {
          if (carrier != null)
          {
            carrier.SaveBinary(manager);
          }
        }
      }
    }

    void IBinaryProvider.LoadBinary(IBinaryManager manager)
    {
      if (ParameterCarriers != null)
      {
        // Mirrors SaveBinary, in the same order with the same null checks.
        foreach (IBinaryProvider carrier in ParameterCarriers)
        {
          if (carrier != null)
          {
            carrier.LoadBinary(manager);
          }
        }
      }
    }
  }
}
