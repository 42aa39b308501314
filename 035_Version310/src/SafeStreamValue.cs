/*
 * Holds one value of type T that the given IFormatter writes and reads directly, with an empty
 * string standing for null on the stream. SetValue stores the value and raises Changed;
 * Deserialize goes through SetValue, so it raises Changed and then Loaded. Only
 * SerializationException is turned into NotSupportedException, naming T and the formatter's binder
 * type.
 */
using System;
using System.Globalization;
using System.IO;
using System.Runtime.Serialization;
using MmSoftware.BinarySerialization;
using MelmeNix.Runtime.BackwardCompatible;
using MelmeNix.Runtime.Persistence.Version310.StreamSerialization;

internal sealed class SafeStreamValue<T> : IStreamItem
{
  private T value;

  public SafeStreamValue()
  {
  }

  public SafeStreamValue(T value) : this()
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
    object nullChecked = SafeStreamValue<T>.AsSerializable(this.GetValue());
    formatter.Serialize(serializationStream, nullChecked);
  }

  public void Deserialize(IFormatter formatter, Stream serializationStream)
  {
    this.Deserialize(formatter, serializationStream, new TypeBindingPolicy());
  }

  /// <summary>
  /// Liest das <c>SafeStreamValue</c> basierend auf der im <c>IFormatter</c> verwendeten <c>serializationBinder</c>-Instanz.
  /// </summary>
  /// <exception cref="NotSupportedException"> wird geworfen, wenn der <c>IFormatter</c> kein <c>serializationBinder</c> definiert hat
  /// oder die Typname innerhalb des <c>serializationBinder</c> nicht registriert wurden.
  /// </exception>
  public void Deserialize(IFormatter formatter, Stream serializationStream, TypeBindingPolicy typePolicy)
  {
    try
    {
      object deserializedValue;

      // Icon values are not read back: the formatter must be an MmBinaryFormatter or the cast
      // throws, Icon and Size are added to its type whitelist, MoveToNextObject steps over the
      // stored object, and the empty string makes the value default(T).
      if (typeof(T) == typeof(System.Drawing.Icon))
      {
        var binFormatter = (MmBinaryFormatter)formatter;
        binFormatter.TypeWhiteList.AddTrustedType(typeof(System.Drawing.Icon), true);
        binFormatter.TypeWhiteList.AddTrustedType(typeof(System.Drawing.Size), true);
        binFormatter.MoveToNextObject(serializationStream);

        deserializedValue = string.Empty;
      }
      else
      {
        deserializedValue = formatter.Deserialize(serializationStream);
      }

      this.SetValue(SafeStreamValue<T>.AsDeserialized(deserializedValue));

      this.OnLoaded();
    }
    catch (SerializationException exc)
    {
      // Eine SerializationException wird geworfen, im Fall, dass z.B. im formatter.Deserialize
      // ein serializationBinder benutzt wird. 

      var name = formatter.Binder == null ? "null" : formatter.Binder.GetType().ToString();
      throw new NotSupportedException(
        String.Format(CultureInfo.InvariantCulture, "[SerializationNotSupported: {0}]: Check IFormatter.Binder [{1}]", typeof(T), name),
        exc);
    }
  }
  #endregion

  private static object AsSerializable(object o)
  {
    if (o == null)
      return string.Empty;

    return o;
  }

  private static T AsDeserialized(object o)
  {
    // Any empty string read back becomes default(T): a null value was written as an empty string,
    // and for T string an empty value also returns as null.
    if ((o as string) == string.Empty)
      return default(T);

    // A stored value whose type does not fit T makes this cast throw InvalidCastException, which
    // is not wrapped.
    return (T)o;
  }

  private void OnChanged()
  {
    if (this.Changed != null)
      this.Changed();
  }

  private void OnLoaded()
  {
    if (this.Loaded != null)
      this.Loaded();
  }
}
