/*
 * Holds one value of type T that a new TypedObjectReader streams on each call, as a list of extra
 * known type names followed by the value's data contract bytes. Deserialize stores the read value
 * with SetValue, so Changed is raised before Loaded. The typePolicy given, or a new
 * TypeBindingPolicy for the two-argument overload, is passed on to ReadItem.
 */
using System;
using System.IO;
using System.Runtime.Serialization;
using MelmeNix.Runtime.BackwardCompatible;
using MelmeNix.Runtime.Persistence.Version310.StreamSerialization;

internal sealed class StreamItemValue<T> : IStreamItem
{
  #region Fields, Properties

  private T value;

  #endregion

  public StreamItemValue()
  {
  }

  public StreamItemValue(T value)
    : this()
  {
    this.value = value;
  }

  #region Events

  public event Action Changed;

  public event Action Loaded;

  #endregion

  public T GetValue()
  {
    return this.value;
  }

  public void SetValue(T value)
  {
    this.value = value;

    this.OnChanged();
  }

  #region Stream Item Implementation

  public void Serialize(IFormatter formatter, Stream serializationStream)
  {
    var binFormatter = new TypedObjectReader<T>(formatter, serializationStream);
    binFormatter.WriteItem(this.GetValue());
  }

  public void Deserialize(IFormatter formatter, Stream serializationStream)
  {
    this.Deserialize(formatter, serializationStream, new TypeBindingPolicy());
  }

  public void Deserialize(IFormatter formatter, Stream serializationStream, TypeBindingPolicy typePolicy)
  {
    var binFormatter = new TypedObjectReader<T>(formatter, serializationStream);
    // If ReadItem could not load the recorded types it returns default(T), which then replaces the
    // current value.
    this.SetValue(binFormatter.ReadItem(typePolicy));

    this.OnLoaded();
  }
  
  #endregion

  private void OnChanged()
  {
    if (this.Changed != null)
    {
      this.Changed();
    }
  }

  private void OnLoaded()
  {
    if (this.Loaded != null)
    {
      this.Loaded();
    }
  }
}
