/*
 * Sends each envelope as a stream of same-id packages written directly by the serialiser, and
 * starts deserialising on receipt as soon as the first package of an id arrives. Each new id gets
 * a PackageReadStream of 8 × MaxSendMessageLength, 8 × 8192 = 65536 bytes, plus a ReadStream work
 * item on the thread group. That work item reads from the stream, blocking whenever it is empty,
 * while OnReceivedPackage feeds it. No end marker is sent; the entry is removed and disposed once
 * DeserializeEnvelope returns.
 */
namespace Fdt.ClrExtension.Common.Transporters.EnvelopeFormatters
{
    using Fdt.ClrExtension.Common.Messages;
    using Fdt.FrameComponent.Utilities;
    using System.Collections.Generic;
    using System.Threading;

    internal sealed class StreamEnvelopeFormatter : EnvelopeFormatter
    {
        private readonly Dictionary<int, PackageReadStream> _readStreams;
        private readonly object _readStreamsLock;
        private Pool<ManualResetEvent> _eventPool;
        private ThreadGroup _threadGroup;

        public StreamEnvelopeFormatter(SendMessageHandler sendMessageHandler, ReceivedEnvelopeHandler receivedEnvelopeHandler)
            : base(sendMessageHandler, receivedEnvelopeHandler)
        {
            _readStreams = new Dictionary<int, PackageReadStream>();
            _readStreamsLock = new object();

            _eventPool = new Pool<ManualResetEvent>(() => new ManualResetEvent(false));
            _threadGroup = new ThreadGroup(typeof(StreamEnvelopeFormatter).Name, 16);
        }

        public override void SendEnvelope(TransporterEnvelope envelope)
        {
            // Each envelope gets a fresh message id. Leaving the using block disposes the write
            // stream, which flushes the last partial package.
            using (PackageWriteStream writeStream = new PackageWriteStream(EnvelopeFormatter.NextMessageId(), MaxDataLength, SendPackage))
            {
                SerializeEnvelope(writeStream, envelope);
            }
        }

        protected override void Dispose(bool disposing)
        {
            // The _eventPool null check makes a second Dispose do nothing.
            if (disposing && _eventPool != null)
            {
                _threadGroup.Dispose();
                _threadGroup = null;

                _eventPool.Dispose();
                _eventPool = null;
            }

            base.Dispose(disposing);
        }

        protected override void OnReceivedPackage(int id, byte[] buffer, int offset, int count)
        {   
            PackageReadStream stream;
            lock (_readStreamsLock)
            {
                if (_readStreams.ContainsKey(id))
                {
                    stream = _readStreams[id];
                }
                else
                {
                    stream = new PackageReadStream(MaxSendMessageLength, _eventPool);

                    _readStreams.Add(id, stream);
                    // Queued only when an id is first seen, so each message has exactly one
                    // reader.
                    _threadGroup.QueueUserWorkItem(ReadStream, id);
                }
            }

            // Fed outside _readStreamsLock because it can block on a full buffer. Holding the lock
            // meanwhile would stall lookups for other ids and the reader's removal of finished
            // entries.
            stream.OnReceivedPackage(buffer, offset, count);
        }

        private void ReadStream(object state)
        {
            int id = (int)state;
            PackageReadStream stream;
            lock (_readStreamsLock)
            {
                if (_readStreams.ContainsKey(id) == false)
                {
                    throw new System.ArgumentException("The parameter must be an existing message ID.", "state");
                }

                stream = _readStreams[id];
            }

            // Blocks on the stream while packages are still arriving and returns once the envelope
            // has been read and handed to the received-envelope handler.
            DeserializeEnvelope(stream);

            lock (_readStreamsLock)
            {
                _readStreams.Remove(id);
            }

            stream.Dispose();
        }
    }
}
