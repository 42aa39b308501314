/*
 * Stores holders whose StreamItem does the serialization, and forwards each holder's Changed event
 * to the list's own Changed. Deserialization builds every holder with new T(), so its
 * parameterless constructor must provide a non-null StreamItem.
 */
using System.IO;
using System.Runtime.Serialization;
using MelmeNix.Runtime.BackwardCompatible;
using MelmeNix.Runtime.Persistence.Version310.StreamSerialization;

internal sealed class StreamItemHolderList<T> : StreamItemListBase<T> where T : IStreamItemHolder, new()
{
  protected override void SerializeItem(IFormatter formatter, Stream serializationStream, T target)
  {
    target.StreamItem.Serialize(formatter, serializationStream);
  }

  protected override T DeserializeItem(IFormatter formatter, Stream serializationStream, TypeBindingPolicy typePolicy)
  {
    var item = new T();
    item.StreamItem.Deserialize(formatter, serializationStream, typePolicy);
    
    return item;
  }

  #region Stream Item Implementation

  protected override void OnItemAdded(T item)
  {
    item.StreamItem.Changed += this.OnCollectionItemChanged;
  }

  protected override void OnItemRemoved(T item)
  {
    // Unsubscribing in the removal hook keeps a removed holder from still raising the list's
    // Changed.
    item.StreamItem.Changed -= this.OnCollectionItemChanged;
  }

  private void OnCollectionItemChanged()
  {
    this.RaiseChanged();
  }
  
  #endregion
}
