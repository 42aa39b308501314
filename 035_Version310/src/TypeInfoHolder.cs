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

  public void Serialize(IFormatter s, Stream stre)
  {
    byte[] data = GetSerializedData();
    s.Serialize(stre, (object) data);
  }

  public void Deserialize(IFormatter s, Stream stre)
  {
    this.Deserialize(s, stre, new TypeBindingPolicy());
  }

  public void Deserialize(IFormatter s, Stream stre, TypeBindingPolicy tPolcy)
  {
    object obj = s.Deserialize(stre);
    if (obj is byte[])
      LoadSerializedData((byte[]) obj, tPolcy);
    else
      throw new MelmeNix.Runtime.Exceptions.EngineeringDataReadException((MelmeNix.Runtime.ILoggingAspectProvider) null, StringResources2.GetResourceString6());
    this.OnLoaded();
  }

  private byte[] GetSerializedData()
  {
    TypeInfoProvider _typeInfoProvider = this.typeInfoProvider;
    return _typeInfoProvider == (TypeInfoProvider) null ? emptyData : _typeInfoProvider.Serialize();
  }

  private void LoadSerializedData(byte[] snv, TypeBindingPolicy tPolcy)
  {
    this.typeInfoProvider = snv.Length == 0 ? (TypeInfoProvider) null : TypeInfoProvider.Deserialize(snv, tPolcy);
  }

  /// <summary>
  /// Fires the <see cref="Changed" /> event.
  /// </summary>
  private void OnChanged()
  {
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
