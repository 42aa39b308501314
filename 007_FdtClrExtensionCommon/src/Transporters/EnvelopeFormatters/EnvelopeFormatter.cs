/*
 * Frames transporter traffic into packages, each a 4-byte big-endian id followed by data, with at
 * most 8192 bytes per package. Outgoing packages are built in one shared write buffer under a lock
 * and handed to the send handler. Incoming messages are split into id and payload and passed to
 * the subclass's OnReceivedPackage. Subclasses decide how an envelope is cut into packages and put
 * back together, using SerializeEnvelope, DeserializeEnvelope and NextMessageId. Deserialization
 * goes through a binder that admits only the envelope's own types, and each decoded envelope is
 * passed to the received-envelope handler.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.Threading;
using Fdt.ClrExtension.Common.Messages;

namespace Fdt.ClrExtension.Common.Transporters.EnvelopeFormatters
{
  internal abstract class EnvelopeFormatter : IDisposable
  {
    /// <summary>
    /// Data bytes per package: 8188, so the data plus the 4-byte id fills the 8192-byte write
    /// buffer exactly.
    /// </summary>
    protected const int MaxDataLength = 1024 * 8 - 4;

    private const int BufferSize = 1024 * 8;

    private const int MessageIdLength = 4;

    /// <summary>
    /// Only the low 15 bits of the process id are kept; for example, 40000 (0x9C40) becomes 0x1C40.
    /// Shifting it into the upper half of a message id therefore never sets the sign bit.
    /// </summary>
    private static readonly ushort ProcessId = (ushort)(Process.GetCurrentProcess().Id & short.MaxValue);

    /// <summary>
    /// Counter shared by every formatter in the process; NextMessageId increments it atomically.
    /// </summary>
    private static int _messageId;

    private readonly SendMessageHandler _sendMessageHandler;
    private readonly ReceivedEnvelopeHandler _receivedEnvelopeHandler;

    /// <summary>
    /// Reused by every SendPackage call. The send handler must be done with its contents before it
    /// returns, because the next send overwrites them.
    /// </summary>
    private readonly byte[] _writeBuffer;
    private readonly object _writeBufferLock;

    protected EnvelopeFormatter(SendMessageHandler sendMessageHandler, ReceivedEnvelopeHandler receivedEnvelopeHandler)
    {
      if (sendMessageHandler == null)
      {
        throw new ArgumentNullException("sendMessageHandler");
      }

      if (receivedEnvelopeHandler == null)
      {
        throw new ArgumentNullException("receivedEnvelopeHandler");
      }

      _sendMessageHandler = sendMessageHandler;
      _receivedEnvelopeHandler = receivedEnvelopeHandler;

      _writeBuffer = new byte[BufferSize];
      _writeBufferLock = new object();
    }

    public void Dispose()
    {
      Dispose(true);
    }

    public virtual int MaxSendMessageLength
    {
      get { return BufferSize; }
    }

    public abstract void SendEnvelope(TransporterEnvelope envelope);

    /// <summary>
    /// buffer must hold at least the 4 id bytes. length includes them, so a message of length 100
    /// yields 96 payload bytes starting at offset 4.
    /// </summary>
    public void OnReceivedMessage(byte[] buffer, int length)
    {
      var id = ReadIntFromByteArray(buffer);
      OnReceivedPackage(id, buffer, MessageIdLength, length - MessageIdLength);
    }

    /// <summary>
    /// Puts the masked process id in the upper 16 bits and the counter's lower 16 bits below it;
    /// for example, process id 0x04D2 and counter 5 give 0x04D20005. The counter part wraps after
    /// 65536 ids, so from then on ids repeat within one process.
    /// </summary>
    protected static int NextMessageId()
    {
      var messageIdHighPart = ProcessId << 16;

      var messageIdLowPart = Interlocked.Increment(ref _messageId) & ushort.MaxValue;
      messageIdHighPart |= messageIdLowPart;

      return messageIdHighPart;
    }

    protected virtual void Dispose(bool disposing)
    {
    }

    protected abstract void OnReceivedPackage(int id, byte[] buffer, int offset, int count);

    /// <summary>
    /// Holding the lock across both the copy and the handler call stops concurrent senders from
    /// mixing their bytes in the shared buffer. count may be at most MaxDataLength.
    /// </summary>
    protected void SendPackage(int id, byte[] buffer, int offset, int count)
    {
      lock (_writeBufferLock)
      {
        WriteIntToByteArray(_writeBuffer, id);
        Buffer.BlockCopy(buffer, offset, _writeBuffer, MessageIdLength, count);

        _sendMessageHandler(_writeBuffer, 0, count + MessageIdLength);
      }
    }

    protected static void SerializeEnvelope(Stream stream, TransporterEnvelope envelope)
    {
      var formatter = new BinaryFormatter();

      formatter.Serialize(stream, envelope);
    }

    protected void DeserializeEnvelope(Stream stream)
    {
      var formatter = new BinaryFormatter { Binder = new EnvelopeBinder() };
      var receivedEnvelope = (TransporterEnvelope) formatter.Deserialize(stream);

      _receivedEnvelopeHandler(receivedEnvelope);
    }

    /// <summary>
    /// Writes value most significant byte first, matching ReadIntFromByteArray; for example,
    /// 0x01020304 becomes the bytes 1, 2, 3, 4.
    /// </summary>
    private static void WriteIntToByteArray(byte[] buffer, int value)
    {
      buffer[0] = (byte) ((value >> 24) & 0xFF);
      buffer[1] = (byte) ((value >> 16) & 0xFF);
      buffer[2] = (byte) ((value >> 8) & 0xFF);
      buffer[3] = (byte) (value & 0xFF);
    }

    private static int ReadIntFromByteArray(byte[] buffer)
    {
      var value = (int) buffer[0];
      value = (value << 8) | buffer[1];
      value = (value << 8) | buffer[2];
      value = (value << 8) | buffer[3];
      return value;
    }

    /// <summary>
    /// Binds only the types a <see cref="TransporterEnvelope"/> is made of, so that received data builds no other object.
    /// </summary>
    private sealed class EnvelopeBinder : SerializationBinder
    {
      /// <summary>
      /// A type is matched on its full name and its assembly full name together, so a differing
      /// assembly name or version is rejected as well.
      /// </summary>
      private static readonly Type[] EnvelopeTypes = { typeof(TransporterEnvelope), typeof(BinaryManager), typeof(List<byte[]>) };

      public override Type BindToType(string assemblyName, string typeName)
      {
        foreach (var type in EnvelopeTypes)
        {
          if (type.FullName == typeName && type.Assembly.FullName == assemblyName)
          {
            return type;
          }
        }

        throw new SerializationException("The type " + typeName + " is not part of a transporter envelope.");
      }
    }
  }
}
