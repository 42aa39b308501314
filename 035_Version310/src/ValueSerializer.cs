/*
 * Item list that hands each element directly to the formatter and casts the next deserialized
 * object back to T0, so T0 must be serializable by that formatter.
 */
using System.IO;
using System.Runtime.Serialization;

internal sealed class ValueSerializer<T0> : StreamItemListBase<T0>
{
    public ValueSerializer()
    {
    }

    protected override void SerializeItem(IFormatter formatter, Stream stream, T0 item)
    {
        formatter.Serialize(stream, item);
    }

    protected override T0 DeserializeItem(IFormatter formatter, Stream stream, MelmeNix.Runtime.BackwardCompatible.TypeBindingPolicy policy)
    {
        return (T0)formatter.Deserialize(stream);
    }
}
