/*
 * Wraps one call parameter so it can travel as a data contract. The type name and string data go
 * into data members, while raw bytes from byte arrays, bitmaps, icons and nested IBinaryProvider
 * payloads go into a field that is not a data member. Create and the static Resolve choose between
 * an object-reference path and the general Serialize/Resolve path, using TypeParser to turn names
 * back into types. The owner must call SaveBinary before sending so the bytes reach a manager and
 * their index is recorded, and LoadBinary after receiving and before Resolve.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Text;
using System.Xml;
using Fdt.FrameComponent.Utilities;

namespace Fdt.ClrExtension.Common.Messages
{
[DataContract]
  public sealed class ParameterCarrier : IBinaryProvider
  {
    /// <summary>
    /// Means no binary slot has been assigned; SaveBinary replaces it with the manager's index.
    /// </summary>
    private const int InvalidIndex = -1;
    /// <summary>
    /// Marks an object-reference carrier, so no index returned by a manager can be mistaken for it.
    /// </summary>
    private const int ObjectReferenceIndex = -2;
    private byte[] _binaryData;

    public ParameterCarrier(ObjectReference objectReference)
    {
      if (objectReference == null)
      {
        throw new ArgumentNullException("objectReference");
      }

      this.BinaryDataIndex = ObjectReferenceIndex;
      this.Serialize(objectReference);
    }

    private ParameterCarrier()
    {
      this.BinaryDataIndex = InvalidIndex;
    }

    public bool IsObjectReference
    {
      get { return this.BinaryDataIndex == ObjectReferenceIndex; }
    }

    [DataMember]
    private string ParameterType { get; set; }

    [DataMember]
    private string ParameterData { get; set; }

    [DataMember]
    private int BinaryDataIndex { get; set; }

    [DataMember]
    private string[] KnownTypes { get; set; }

    public static ParameterCarrier Create(object parameter)
    {
      if (parameter == null)
      {
        return null;
      }

      // References are not serialized: only the reference's Guid and interface name are carried.
      var connectionId = parameter as ObjectReference;
      if (connectionId != null)
      {
        return new ParameterCarrier(connectionId);
      }

      ParameterCarrier parameterCarrier = new ParameterCarrier();
      parameterCarrier.Serialize(parameter);

      return parameterCarrier;
    }

    public static object Resolve(ParameterCarrier parameterCarrier)
    {
      if (parameterCarrier == null)
      {
        return null;
      }

      if (parameterCarrier.IsObjectReference)
      {
        return parameterCarrier.ResolveObjectReference();
      }

      return parameterCarrier.Resolve();
    }

    public ObjectReference ResolveObjectReference()
    {
      if (!this.IsObjectReference)
      {
        throw new InvalidOperationException("The parameter carrier does not contains object reference.");
      }

      // For references, ParameterType holds the implemented interface name rather than an
      // assembly-qualified type name.
      var connectionId = new ObjectReference(new Guid(this.ParameterData), ParameterType);
      return connectionId;
    }

    public override bool Equals(object obj)
    {
      var other = obj as ParameterCarrier;
      if (other == null)
      {
        return false;
      }

      // Only the two strings are compared; the binary payload and its index take no part, and
      // GetHashCode matches this.
      return ParameterType == other.ParameterType && ParameterData == other.ParameterData;
    }

    public override int GetHashCode()
    {
      return (ParameterType == null ? 0 : ParameterType.GetHashCode()) ^ (ParameterData == null ? 0 : ParameterData.GetHashCode());
    }

    void IBinaryProvider.SaveBinary(IBinaryManager manager)
    {
      if (manager == null)
      {
        throw new ArgumentNullException("manager");
      }

      // Carriers with no payload keep their index of -1 or -2, and LoadBinary later skips them.
      if ((_binaryData != null))
      {
        this.BinaryDataIndex = manager.SaveBinary(_binaryData);
      }
    }

    void IBinaryProvider.LoadBinary(IBinaryManager manager)
    {
      if (manager == null)
      {
        throw new ArgumentNullException("manager");
      }

      // Skips both -1 and -2, so reference carriers and carriers without a payload load nothing.
      if (this.BinaryDataIndex > InvalidIndex)
      {
        _binaryData = manager.LoadBinary(this.BinaryDataIndex);
      }
    }

    private static string SerializeObject(object obj, IEnumerable<Type> knownTypes)
    {
      Type type = obj.GetType();
      DataContractSerializer serializer = knownTypes != null ? new DataContractSerializer(type, knownTypes) : new DataContractSerializer(type);
      using (MemoryStream memoryStream = new MemoryStream())
      {
        serializer.WriteObject(memoryStream, obj);
        return Encoding.UTF8.GetString(memoryStream.ToArray());
      }
    }

    private static byte[] SerializeBitmap(Bitmap bitmap)
    {
      if (bitmap == null)
      {
        return null;
      }

      using (MemoryStream memoryStream = new MemoryStream())
      {
        ImageFormat rawFormat = bitmap.RawFormat;
        // An in-memory bitmap has no encoder of its own, so it is written as BMP instead.
        if (rawFormat.Equals(ImageFormat.MemoryBmp))
        {
          rawFormat = ImageFormat.Bmp;
        }

        bitmap.Save(memoryStream, rawFormat);
        return memoryStream.ToArray();
      }
    }

    private static byte[] SerializeIcon(Icon icon)
    {
      if (icon == null)
      {
        return null;
      }

      using (MemoryStream memoryStream = new MemoryStream())
      {
        icon.Save(memoryStream);
        return memoryStream.ToArray();
      }
    }

    private static object ResolveObject(string data, Type type, ICollection<string> knownTypeNames)
    {
      DataContractSerializer serializer;
      if (knownTypeNames != null && knownTypeNames.Count > 0)
      {
        List<Type> knownTypes = new List<Type>();
        foreach (var knownType in knownTypeNames)
        {
          Type t = TypeParser.GetType(knownType);
          if (t == null)
          {
            // If any recorded known-type name cannot be resolved, the whole parameter resolves to
            // null instead of throwing.
            return null;
          }

          knownTypes.Add(t);
        }

        serializer = new DataContractSerializer(type, knownTypes);
      }
      else
      {
        serializer = new DataContractSerializer(type);
      }

      using (var stream = new MemoryStream(Encoding.UTF8.GetBytes(data)))
      {
        var reader = XmlDictionaryReader.CreateTextReader(stream, Encoding.UTF8, new XmlDictionaryReaderQuotas(), null);
        return serializer.ReadObject(reader);
      }
    }

    private static Bitmap ResolveBitmap(byte[] data)
    {
      if (data == null)
      {
        return null;
      }

      using (MemoryStream memoryStream = new MemoryStream(data))
      {
        // GDI+ needs the source stream for as long as this bitmap lives, so a copy that does not
        // depend on the stream is returned.
        var tempBitmap = new Bitmap(memoryStream);
        return new Bitmap(tempBitmap);
      }
    }

    private static Icon ResolveIcon(byte[] data)
    {
      if (data == null)
      {
        return null;
      }

      using (var memoryStream = new MemoryStream(data))
      {
        return new Icon(memoryStream);
      }
    }

    private void Serialize(ObjectReference objectReference)
    {
      this.ParameterType = objectReference.ImplementedInterface;
      this.ParameterData = objectReference.Id.ToString();
    }

    private void Serialize(object parameter)
    {
      Type type = parameter.GetType();
      // For a string "abc" this stores the String type name with ParameterData "abc"; no binary
      // data is set, so the index stays -1.
      this.ParameterType = type.AssemblyQualifiedName;

      // Types are matched exactly, so for a byte array, for example, only _binaryData is set and
      // ParameterData stays null.
      if (type == typeof(byte[]))
      {
        _binaryData = (byte[])parameter;
        return;
      }

      if (type == typeof(string))
      {
        this.ParameterData = (string)parameter;
        return;
      }

      if (type == typeof(Bitmap))
      {
        _binaryData = SerializeBitmap(parameter as Bitmap);
        return;
      }

      if (type == typeof(Icon))
      {
        _binaryData = SerializeIcon(parameter as Icon);
        return;
      }

      // There is no return here: the provider's payloads are combined into one array, and the
      // object itself still goes through XML serialization below.
      IBinaryProvider binaryProvider = parameter as IBinaryProvider;
      if (binaryProvider != null)
      {
        BinaryManager manager = new BinaryManager();
        binaryProvider.SaveBinary(manager);
        _binaryData = manager.CombineBinaryData();
      }

      KnownTypesAnalyzer analyzer = new KnownTypesAnalyzer();
      var ktcAgainst = analyzer.GetKnownTypes(parameter);

      this.ParameterData = SerializeObject(parameter, ktcAgainst);

      // Known types are recorded by name so ResolveObject can build an equivalent serializer on
      // the receiving side.
      if (ktcAgainst != null)
      {
        this.KnownTypes = ktcAgainst.Select(t => t.AssemblyQualifiedName).ToArray();
      }
    }

    private object Resolve()
    {
      object result;
      Type type = TypeParser.GetType(this.ParameterType);

      if (type == typeof(byte[]))
      {
        result = _binaryData;
      }
      else if (type == typeof(string))
      {
        result = this.ParameterData;
      }
      else if (type == typeof(Bitmap))
      {
        result = ResolveBitmap(_binaryData);
      }
      else if (type == typeof(Icon))
      {
        result = ResolveIcon(_binaryData);
      }
      else
      {
        // Every type other than the four special ones goes through XML, and binary parts are
        // restored afterwards from the combined array.
        result = ResolveObject(this.ParameterData, type, this.KnownTypes);

        IBinaryProvider binaryProvider = result as IBinaryProvider;
        if (binaryProvider != null)
        {
          BinaryManager manager = new BinaryManager(_binaryData);
          binaryProvider.LoadBinary(manager);
        }
      }

      return result;
    }
  }
}
