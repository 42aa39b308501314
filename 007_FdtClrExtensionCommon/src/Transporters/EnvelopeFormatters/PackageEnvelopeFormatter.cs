/*
 * Sends each serialized envelope as one package with id 0, or, when it is larger than
 * MaxDataLength, as a run of packages that share a positive id and end with that id negated. On
 * receipt, id 0 is deserialized at once. A positive id appends to a MemoryStream kept for that id.
 * A negative id appends the last piece, deserializes the whole stream and drops it.
 */
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.IO;

using Fdt.ClrExtension.Common.Messages;


namespace Fdt.ClrExtension.Common.Transporters.EnvelopeFormatters
{
  [SuppressMessage("Microsoft.Performance", "CA1812:AvoidUninstantiatedInternalClasses")]
  internal sealed class PackageEnvelopeFormatter : EnvelopeFormatter
  {
    /// <summary>
    /// Partial messages keyed by their positive id, so pieces of different large messages can
    /// arrive interleaved.
    /// </summary>
    private readonly Dictionary<int, MemoryStream> _readStreams;

    public PackageEnvelopeFormatter(SendMessageHandler sendMessageHandler, ReceivedEnvelopeHandler receivedEnvelopeHandler)
      : base(sendMessageHandler, receivedEnvelopeHandler)
    {
      _readStreams = new Dictionary<int, MemoryStream>();
    }

    public override void SendEnvelope(TransporterEnvelope envelope)
    {
      using (var memoryStream = new MemoryStream())
      {
        SerializeEnvelope(memoryStream, envelope);
        var message = memoryStream.ToArray();
        SendBinary(message);
      }
    }

    protected override void OnReceivedPackage(int id, byte[] buffer, int offset, int count)
    {
      if (id == 0)
      {
        using (var stream = new MemoryStream(buffer, offset, count))
        {
          DeserializeEnvelope(stream);
        }
      }
      else if (id < 0)
      {
        id = -id;
        // A final package needs earlier pieces stored under the same id; if there are none, the
        // indexer throws KeyNotFoundException.
        var readStream = _readStreams[id];
        readStream.Write(buffer, offset, count);
        // Rewinds so deserialization reads the whole reassembled message instead of starting at
        // the end left by the writes.
        readStream.Seek(0, SeekOrigin.Begin);
        DeserializeEnvelope(readStream);
        readStream.Dispose();
        _readStreams.Remove(id);
      }
      else
      {
          MemoryStream readStream;
          if (_readStreams.ContainsKey(id))
          {
              readStream = _readStreams[id];
          }
          else
          {
              readStream = new MemoryStream();
              _readStreams.Add(id, readStream);
          }
          readStream.Write(buffer, offset, count);
      }
    }

    private void SendBinary(byte[] message)
    {
      var total = message.Length;

      // For example, 20000 bytes go out as 8188 and 8188 under id, then 3624 under -id. Exactly
      // 8188 bytes still fit in one id-0 package, and 16376 bytes become one 8188-byte piece plus
      // a final 8188-byte piece.
      if (total <= EnvelopeFormatter.MaxDataLength)
      {
        SendPackage(0, message, 0, total);
      }
      else
      {
        var id = NextMessageId();
        // Keeps the id positive, because the receiver reads a negative sign as the end marker.
        if (id < 0)
          id = -id;
        var offset = 0;

        while (total > EnvelopeFormatter.MaxDataLength)
        {
          SendPackage(id, message, offset, MaxDataLength);
          offset += MaxDataLength;
          total -= MaxDataLength;
        }

        SendPackage(-id, message, offset, total);
      }
    }
  }
}
