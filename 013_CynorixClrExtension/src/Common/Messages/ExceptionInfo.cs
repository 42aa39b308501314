using System;
using System.IO;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;

namespace Fdt.ClrExtension.Common.Messages
{
  /// <summary>
  /// An exception thrown on the other side: the serialized exception, with its type and message
  /// for when it cannot be deserialized here.
  /// </summary>
  [DataContract]
  public class ExceptionInfo
  {
    [DataMember]
    public string ExceptionType { get; private set; }

    [DataMember]
    public string Message { get; private set; }

    [DataMember]
    private byte[] SerializedException { get; set; }

    public static ExceptionInfo Create(Exception exception)
    {
      if (exception == null)
      {
        throw new ArgumentNullException("exception");
      }

      var info = new ExceptionInfo
      {
        ExceptionType = exception.GetType().AssemblyQualifiedName,
        Message = exception.Message
      };

      try
      {
        using (var stream = new MemoryStream())
        {
          new BinaryFormatter().Serialize(stream, exception);
          info.SerializedException = stream.ToArray();
        }
      }
      catch (SerializationException)
      {
        // An exception that cannot be serialized travels as type name and message only.
      }

      return info;
    }

    /// <summary>
    /// Returns the exception, or null if it cannot be deserialized on this side.
    /// </summary>
    public static Exception Resolve(ExceptionInfo exceptionInfo)
    {
      if (exceptionInfo == null || exceptionInfo.SerializedException == null)
      {
        return null;
      }

      try
      {
        using (var stream = new MemoryStream(exceptionInfo.SerializedException))
        {
          return (Exception)new BinaryFormatter().Deserialize(stream);
        }
      }
      catch (SerializationException)
      {
        return null;
      }
    }
  }
}
