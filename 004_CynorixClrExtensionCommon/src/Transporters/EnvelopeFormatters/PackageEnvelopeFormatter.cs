/*
 * Serialises each envelope to memory and sends it in one of two ways. A small envelope goes as a
 * single package with id 0; a larger one is split into fixed-size fragments that share a positive
 * id, and the last fragment carries the negated id. On receipt, fragments are appended to a per-id
 * MemoryStream until the negative id arrives; the stream is then rewound, deserialised and
 * dropped.
 */
namespace Fdt.ClrExtension.Common.Transporters.EnvelopeFormatters
{
    using Fdt.ClrExtension.Common.Messages;
    using System.Collections.Generic;
    using System.Diagnostics.CodeAnalysis;
    using System.IO;

    [SuppressMessage("Microsoft.Performance", "CA1812:AvoidUninstantiatedInternalClasses")]
    internal sealed class PackageEnvelopeFormatter : EnvelopeFormatter
    {

        /// <summary>
        /// Holds partial messages keyed by positive package id, from the first fragment until the
        /// final negative-id fragment.
        /// </summary>
        private readonly Dictionary<int, MemoryStream> _readStreams;

        public PackageEnvelopeFormatter(SendMessageHandler sendMessageHandler, ReceivedEnvelopeHandler receivedEnvelopeHandler)
            : base(sendMessageHandler, receivedEnvelopeHandler)
        {
            _readStreams = new Dictionary<int, MemoryStream>();
        }

        public override void SendEnvelope(TransporterEnvelope envelope)
        {
            using (MemoryStream stream = new MemoryStream())
            {
                SerializeEnvelope(stream, envelope);

                byte[] message = stream.ToArray();

                SendBinary(message);
            }
        }

        protected override void OnReceivedPackage(int packageId, byte[] buffer, int offset, int count)
        {
            if (packageId == 0)
            {
                using (MemoryStream stream = new MemoryStream(buffer, offset, count))
                {
                    DeserializeEnvelope(stream);
                }
            }
            else if (packageId < 0)
            {
                packageId = -packageId;

                // The final fragment expects earlier fragments under the same id; without them the
                // indexer throws KeyNotFoundException.
                MemoryStream stream = _readStreams[packageId];

                stream.Write(buffer, offset, count);
                // Rewinds the stream, because the writes left its position at the end.
                stream.Seek(0, SeekOrigin.Begin);

                DeserializeEnvelope(stream);

                stream.Dispose();
                _readStreams.Remove(packageId);
            }
            else
            {
                MemoryStream stream;

                if (_readStreams.ContainsKey(packageId))
                {
                    stream = _readStreams[packageId];
                }
                else
                {
                    stream = new MemoryStream();
                    _readStreams.Add(packageId, stream);
                }

                stream.Write(buffer, offset, count);
            }
        }

        private void SendBinary(byte[] message)
        {
            int dataLength = message.Length;

            // Example with MaxDataLength 8188: 20000 bytes go out as two 8188-byte fragments under
            // id n and 3624 bytes under -n. A message of 8188 bytes or fewer goes as one package
            // with id 0.
            if (dataLength <= EnvelopeFormatter.MaxDataLength)
            {
                SendPackage(0, message, 0, dataLength);
            }
            else
            {
                int packageId = EnvelopeFormatter.NextMessageId();

                // NextMessageId limits the process part to 15 bits, so ids come out non-negative.
                // Keeping the id positive leaves -packageId free to act as the end marker.
                if (packageId < 0)
                {
                    packageId = -packageId;
                }

                int offset = 0;
                while (dataLength > EnvelopeFormatter.MaxDataLength)
                {
                    SendPackage(packageId, message, offset, EnvelopeFormatter.MaxDataLength);

                    offset += EnvelopeFormatter.MaxDataLength;
                    dataLength -= EnvelopeFormatter.MaxDataLength;
                }

                SendPackage(-packageId, message, offset, dataLength);
            }
        }

    }
}
