using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Xml;
using MelmeNix.Runtime.BackwardCompatible;
using MelmeNix.Runtime.Persistence.Version310.StreamSerialization;
using MelmeNix.Runtime.Persistence.Version310.TypeBinders;

internal sealed class TypedObjectReader<T>
{
  #region Fields, Properties

  private readonly IFormatter formatter;
  private readonly Stream serializationStream;
  private IEnumerable<Type> knownTypes;
  private Type specializedFormatterType;
  #endregion

  public TypedObjectReader(IFormatter formatter, Stream serializationStream)
  {
    this.formatter = formatter;
    this.serializationStream = serializationStream;
  }

  #region Stream Item Implementation

  /// <summary>
  /// Writes the value as <see cref="ReadItem"/> reads it: the assembly qualified names of the types the value
  /// needs besides its declared type, then the value's data contract XML as bytes.
  /// </summary>
  public void WriteItem(T value)
  {
    var types = new List<Type>();
    if (value is System.Collections.IEnumerable items && !(value is string))
    {
      Type elementType = typeof(T).IsArray ? typeof(T).GetElementType() : typeof(object);
      foreach (object item in items)
      {
        if (item != null && item.GetType() != elementType && !types.Contains(item.GetType()))
        {
          types.Add(item.GetType());
        }
      }
    }
    else if (value != null && value.GetType() != typeof(T))
    {
      types.Add(value.GetType());
    }

    var assemblyNames = new ValueSerializer<string>();
    assemblyNames.SetItems(types.Select(type => type.AssemblyQualifiedName).ToList());
    assemblyNames.Serialize(this.formatter, this.serializationStream);

    using (var memoryStream = new MemoryStream())
    {
      new DataContractSerializer(typeof(T), types).WriteObject(memoryStream, value);
      this.formatter.Serialize(this.serializationStream, memoryStream.ToArray());
    }
  }

  public T ReadItem(TypeBindingPolicy typePolicy)
  {
    bool typesNotLoaded;
    this.StreamItemDeserializeResolveKnownTypes(typePolicy, out typesNotLoaded);

    return this.StreamItemDeserializeSerializedData(typesNotLoaded);
  }
  #endregion

  private void StreamItemDeserializeResolveKnownTypes(TypeBindingPolicy typePolicy, out bool typesNotLoaded)
  {
    var assemblyNames = new ValueSerializer<string>();

    assemblyNames.Deserialize(this.formatter, this.serializationStream, typePolicy);
    var binder = new AssemblyVersionIndependentDeserializationBinder();

    try
    {
      // Each assembly qualified name is split behind its type name (generic arguments included) and bound
      // through the binder, so that no type of an assembly outside its white list is loaded or becomes known.
      this.knownTypes = assemblyNames
        .Select(typeName =>
        {
          var split = typeName.IndexOf(',', typeName.LastIndexOf(']') + 1);
          return binder.BindToType(typeName.Substring(split + 1).Trim(), typeName.Substring(0, split));
        })
        .ToList();

      // The binder answers null for a type it cannot find.
      typesNotLoaded = this.knownTypes.Contains(null);
    }
    catch (FileNotFoundException)
    {
      typesNotLoaded = true;
    }
    catch (FileLoadException)
    {
      typesNotLoaded = true;
    }
  }

  private T StreamItemDeserializeSerializedData(bool typesNotLoaded)
  {
    try
    {
      var content    = default(T);
      var wrappedObj = this.formatter.Deserialize(this.serializationStream);
      this.specializedFormatterType = wrappedObj as Type;
      if (this.specializedFormatterType != null)
      {
        var rawContainer = (byte[])this.formatter.Deserialize(this.serializationStream);

        // Falls die Typen der Nutzdaten nicht geladen werden konnten, werden sie auch nicht deserialisiert.
        if (!typesNotLoaded)
          content = this.PerformContentDeserialization(rawContainer, this.specializedFormatterType);
      }
      else
      {
        var rawContainer = (byte[])wrappedObj;

        // Falls die Typen der Nutzdaten nicht geladen werden konnten, werden sie auch nicht deserialisiert.
        if (!typesNotLoaded)
          content = this.PerformContentDeserialization(rawContainer, typeof(T));
      }

      return content;
    }
    catch (SerializationException exc)
    {
      throw new NotSupportedException(StreamItemCollectionBaseAbstraction.SerializationNotSupportedExceptionMessageSerializationContext, exc);
    }
  }

  private T PerformContentDeserialization(byte[] rawContainer, Type specializedType)
  {
    try
    {
      using (var memoryStream = new MemoryStream(rawContainer))
      {
        var innerSerializer = new DataContractSerializer(specializedType, this.knownTypes);
        return (T)innerSerializer.ReadObject(memoryStream);
      }
    }
    catch (SerializationException exc)
    {
      throw new NotSupportedException(StreamItemCollectionBaseAbstraction.SerializationNotSupportedExceptionMessageSerializationContext, exc);
    }
    catch (XmlException exc)
    {
      throw new NotSupportedException(StreamItemCollectionBaseAbstraction.SerializationNotSupportedExceptionMessageXmlContent, exc);
    }
    catch (InvalidDataContractException exc)
    {
      throw new NotSupportedException(StreamItemCollectionBaseAbstraction.AttemptToDeserializedFDT431AssemblyBecauseOfBindingFailure, exc);
    }
  }
}
