/*
 * Stream-item list whose elements write and read themselves; reading creates each element with its
 * parameterless constructor and then fills it from the stream. The list subscribes to an element
 * when it is added and unsubscribes when it is removed, so a Changed event from any contained
 * element raises the list's own Changed.
 */
using System;
using System.IO;
using System.Runtime.Serialization;

internal sealed class StreamItemSerializer<T0> : StreamItemListBase<T0> where T0 : MelmeNix.Runtime.Persistence.Version310.StreamSerialization.IStreamItem, new()
{
    public StreamItemSerializer()
    {
    }

    protected override void SerializeItem(IFormatter formatter, Stream stream, T0 item)
    {
        item.Serialize(formatter, stream);
    }

    protected override T0 DeserializeItem(IFormatter formatter, Stream stream, MelmeNix.Runtime.BackwardCompatible.TypeBindingPolicy policy)
    {
        var item = new T0();
        item.Deserialize(formatter, stream, policy);

        return item;
    }

    protected override void OnItemAdded(T0 item)
    {
        item.Changed += new Action(this.OnItemChanged);
    }

    protected override void OnItemRemoved(T0 item)
    {
        item.Changed -= new Action(this.OnItemChanged);
    }

    private void OnItemChanged()
    {
        this.RaiseChanged();
    }
}
