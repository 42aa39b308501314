/*
 * Turns a TransporterMessage into a serializable envelope made of its type name, XML text and a
 * BinaryManager, and back again. Package runs the message's SaveBinary before XML serialization,
 * so any indices it records end up in the XML. Unpackage resolves the type through TypeParser,
 * deserializes it, then hands the same manager to LoadBinary. The manager stays null when the
 * message does not implement IBinaryProvider.
 */
using System;
using System.IO;
using System.Runtime.Serialization;
using System.Text;
using System.Xml;

namespace Fdt.ClrExtension.Common.Messages
{
  [Serializable]
  public sealed class TransporterEnvelope
  {
    private readonly string _messageType;
    private readonly string _messageData;
    private readonly BinaryManager _binaryManager;

    /// <summary>
    /// Initializes a new instance of the <see cref="TransporterEnvelope"/> class.
    /// </summary>
    /// <param name="messageType">Type of the message.</param>
    /// <param name="messageData">The message data.</param>
    /// <param name="binaryManager">The Binary manager.</param>
    private TransporterEnvelope(string messageType, string messageData, BinaryManager binaryManager)
    {
      _messageType = messageType;
      _messageData = messageData;
      _binaryManager = binaryManager;
    }

    public static TransporterEnvelope Package(TransporterMessage transporterMessage)
    {
      if (transporterMessage == null)
      {
        throw new ArgumentNullException("transporterMessage");
      }

      BinaryManager manager = null;

      var binaryProvider = transporterMessage as IBinaryProvider;
      if (binaryProvider != null)
      {
        manager = new BinaryManager();
        // This must happen before WriteObject, because it is what assigns the indices that get
        // serialized.
        binaryProvider.SaveBinary(manager);
      }

      var serializer = new DataContractSerializer(transporterMessage.GetType());
      StringBuilder sb = new StringBuilder();
      using (var stream = XmlWriter.Create(sb))
      {
        serializer.WriteObject(stream, transporterMessage);
      }

      // The assembly-qualified name is what Unpackage passes to TypeParser to pick the serializer
      // type.
      return new TransporterEnvelope(transporterMessage.GetType().AssemblyQualifiedName, sb.ToString(), manager);
    }

    public TransporterMessage Unpackage()
    {
      Type type = TypeParser.GetType(_messageType);

      var serializer = new DataContractSerializer(type);
      TransporterMessage message;

      StringReader reader = null;
      try
      {
        reader = new StringReader(_messageData);
        using (var stream = XmlReader.Create(reader))
        {
          // Once the XmlReader exists, the finally block no longer disposes the StringReader; it
          // does so only when XmlReader.Create throws.
          reader = null;
          message = (TransporterMessage)serializer.ReadObject(stream);
        }
      }
      finally
      {
        if (reader != null) reader.Dispose();
      }

      IBinaryProvider binaryProvider = message as IBinaryProvider;
      if (binaryProvider != null)
      {
        // This restores binary payloads only after deserialization, because the indices come from
        // the XML.
        binaryProvider.LoadBinary(_binaryManager);
      }

      return message;
    }
  }
}
