/*
 * List whose items each go through their own StreamDataContractSerializer, so every item is
 * written with its own known type names, runtime type and payload, after the count that
 * StreamListBase writes first.
 */
using System.IO;
using System.Runtime.Serialization;

namespace MelmeNix.Runtime.Data.Persistence
{
    internal sealed class StreamDataContractList<T> : StreamListBase<T>
    { 
        protected override void SerializeItem(IFormatter formatter, Stream stream, T item)
        {
            StreamDataContractSerializer<T> serializer = new StreamDataContractSerializer<T>(formatter, stream);
            serializer.Serialize(item);
        }

        protected override T DeserializeItem(IFormatter formatter, Stream stream)
        {
            StreamDataContractSerializer<T> serializer = new StreamDataContractSerializer<T>(formatter, stream);
            T value = serializer.Deserialize();
            return value;
        }
    }
}
