/*
 * Holds an optional TypeInfoProvider and persists it through an IFormatter as one byte array. A
 * null provider is written as an empty array, and an empty array reads back as null.
 * SetTypeInfoProvider raises Changed. Deserialize replaces the provider directly, so it raises
 * Loaded instead of Changed. The FDT version and DTM category getters read from the current
 * provider, so they need one to be set.
 */
using System;
using System.IO;
using System.Runtime.Serialization;
using MelmeNix.Runtime.BackwardCompatible;
using MelmeNix.Runtime.Persistence.Version310.TypeInfoProviders;

internal sealed class TypeInfoHolder : MelmeNix.Runtime.Persistence.Version310.StreamSerialization.IStreamItem
{
  private static readonly byte[] emptyData = new byte[0];
  private TypeInfoProvider typeInfoProvider;

  public event Action Changed;

  public event Action Loaded;

  public TypeInfoProvider GetTypeInfoProvider()
  {
    return this.typeInfoProvider;
  }

  public void SetTypeInfoProvider(TypeInfoProvider typeInfoProvider)
  {
    this.typeInfoProvider = typeInfoProvider;
    this.OnChanged();
  }

  public MelmeNix.Runtime.FDTVersion GetFdtVersion()
  {
    return this.typeInfoProvider.SupportedFDTVersion;
  }

  public Fdt.Dtm.DtmCategory GetDtmCategory()
  {
    return this.typeInfoProvider.DTMType;
  }

  public void Serialize(IFormatter formatter, Stream stream)
  {
    byte[] data = GetSerializedData();
    formatter.Serialize(stream, data);
  }

  public void Deserialize(IFormatter formatter, Stream stream)
  {
    this.Deserialize(formatter, stream, new TypeBindingPolicy());
  }

  public void Deserialize(IFormatter formatter, Stream stream, TypeBindingPolicy bindingPolicy)
  {
    object deserialized = formatter.Deserialize(stream);
    // Any payload other than a byte array throws EngineeringDataReadException, and in that case
    // Loaded is not raised.
    if (deserialized is byte[])
      LoadSerializedData((byte[]) deserialized, bindingPolicy);
    else
      throw new MelmeNix.Runtime.Exceptions.EngineeringDataReadException((MelmeNix.Runtime.ILoggingAspectProvider) null, StringResources2.GetResourceString6());
    this.OnLoaded();
  }

  private byte[] GetSerializedData()
  {
    TypeInfoProvider _typeInfoProvider = this.typeInfoProvider;
    // The field is read once into a local, so the null check and the Serialize call use the same
    // provider.
    return _typeInfoProvider == null ? emptyData : _typeInfoProvider.Serialize();
  }

  private void LoadSerializedData(byte[] data, TypeBindingPolicy bindingPolicy)
  {
    // A zero-length array restores the null provider that GetSerializedData wrote as emptyData.
    this.typeInfoProvider = data.Length == 0 ? null : TypeInfoProvider.Deserialize(data, bindingPolicy);
  }

  /// <summary>
  /// Fires the <see cref="Changed" /> event.
  /// </summary>
  private void OnChanged()
  {
    // The handler is copied to a local so that an unsubscribe between the null check and the call
    // cannot cause a null invocation.
    Action eventHandler = this.Changed;
    if (eventHandler == null)
      return;
    eventHandler();
  }

  /// <summary>
  /// Fires the <see cref="Loaded" /> event.
  /// </summary>
  private void OnLoaded()
  {
    Action eventHandler = this.Loaded;
    if (eventHandler == null)
      return;
    eventHandler();
  }
}
