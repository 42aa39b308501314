/*
 * Adapts TypedObjectReader to the list base: each item is written and read by a new reader over
 * the shared formatter and stream, after the count that the base class writes first.
 */
using System.IO;
using System.Runtime.Serialization;
using MelmeNix.Runtime.BackwardCompatible;

internal sealed class DirectStreamList<T> : StreamItemListBase<T>
{
  protected override void SerializeItem(IFormatter formatter, Stream serializationStream, T target)
  {
    var writer = new TypedObjectReader<T>(formatter, serializationStream);
    writer.WriteItem(target);
  }

  protected override T DeserializeItem(IFormatter formatter, Stream serializationStream, TypeBindingPolicy typePolicy)
  {
    var reader = new TypedObjectReader<T>(formatter, serializationStream);
    return reader.ReadItem(typePolicy);
  }
}
