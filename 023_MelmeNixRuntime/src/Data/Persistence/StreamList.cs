/*
 * List whose items are written and read directly by the formatter, each read back by casting to T,
 * after the count that StreamListBase writes.
 */
using System.IO;
using System.Runtime.Serialization;

namespace MelmeNix.Runtime.Data.Persistence
{
    internal sealed class StreamList<T> : StreamListBase<T>
    { 
        protected override void SerializeItem(IFormatter formatter, Stream stream, T item)
        {
            formatter.Serialize(stream, item);
        }

        protected override T DeserializeItem(IFormatter formatter, Stream stream)
        {
            T value = (T)formatter.Deserialize(stream);
            return value;
        }
    }
}
