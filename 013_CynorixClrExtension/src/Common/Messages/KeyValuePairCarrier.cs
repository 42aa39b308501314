/*
 * Splits a key-value pair into its type name and two carriers. The binary data is saved and loaded
 * key first, then value, and an absent part is skipped in both passes.
 */
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  /// <summary>
  /// Carries a KeyValuePair as its two parts, each carried by the rules for parameters.
  /// </summary>
  [DataContract]
  public class KeyValuePairCarrier : IBinaryProvider
  {
    [DataMember]
    public string KeyValuePairType { get; set; }

    [DataMember]
    public ParameterCarrier Key { get; set; }

    [DataMember]
    public ParameterCarrier Value { get; set; }

    void IBinaryProvider.SaveBinary(IBinaryManager manager)
    {
      // Key before value, the same order LoadBinary uses.
      if (Key != null)
      {
        ((IBinaryProvider)Key).SaveBinary(manager);
      }
      if (Value != null)
      {
        ((IBinaryProvider)Value).SaveBinary(manager);
      }
    }

    void IBinaryProvider.LoadBinary(IBinaryManager manager)
    {
      if (Key != null)
      {
        ((IBinaryProvider)Key).LoadBinary(manager);
      }
      if (Value != null)
      {
        ((IBinaryProvider)Value).LoadBinary(manager);
      }
    }
  }
}
