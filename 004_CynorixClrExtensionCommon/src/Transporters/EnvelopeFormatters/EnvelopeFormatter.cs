namespace Fdt.ClrExtension.Common.Transporters.EnvelopeFormatters
{
    using System;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.IO;
    using System.Runtime.Serialization;
    using System.Runtime.Serialization.Formatters.Binary;
    using System.Threading;
    using Fdt.ClrExtension.Common.Messages;

    /// <summary>
    /// <c>EnvelopFormatter</c> presents methods for transfered the <c>TransporterEnvelope</c>.
    /// </summary>
    internal abstract class EnvelopeFormatter : IDisposable
    {
        protected const int MaxDataLength = 8188;
        private const int BufferSize = MaxDataLength + 4;

        private const int MessageIdLength = 4;

        private static readonly ushort ProcessId = (ushort)(Process.GetCurrentProcess().Id & 0x7fff);

        private static int _messageId = 0;

        /// <summary>
        /// The delegate for send message..
        /// </summary>
        private readonly SendMessageHandler _sendMessageHandler;
        
        /// <summary>
        /// The delegate of received a enveolpe.
        /// </summary>
        private readonly ReceivedEnvelopeHandler _receivedEnvelopeHandler;

        /// <summary>
        /// The buffer for write envelope.
        /// </summary>
        private readonly byte[] _writeBuffer;

        /// <summary>
        /// Locker for write envelope.
        /// </summary>
        private readonly object _writeBufferLock;
        
        /// <summary>
        /// Initializes a new instance of the <c>EnvelopeFormatter</c> class.
        /// </summary>
        /// <param name="sendMessageHandler">The delegate of send message.</param>
        /// <param name="receivedEnvelopeHandler">The delegate of received message.</param>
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

            _writeBuffer = new byte[EnvelopeFormatter.BufferSize];
            _writeBufferLock = new object();
        }

        /// <summary>
        /// Send the transporter envelope.
        /// </summary>
        /// <param name="envelope">The instance of <c>TransporterEnvelope</c>.</param>
        public abstract void SendEnvelope(TransporterEnvelope envelope);

        /// <summary>
        /// Handles a received package.
        /// </summary>
        /// <param name="id">The package id.</param>
        /// <param name="buffer">The buffer that contains the package.</param>
        /// <param name="offset">The offset of the data in the buffer.</param>
        /// <param name="count">The data size of the package.</param>
        protected abstract void OnReceivedPackage(int id, byte[] buffer, int offset, int count);

        #region IDisposable Members

        /// <summary>
        /// Drived the <c>IDispose.Dispose</c>, implements formatter specific in <c>Dispose(bool)</c>.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
        }

        #endregion
        
        /// <summary>
        /// Gets the MaxSendMessageLength of the current <c>EnvelopeFormatter</c>.
        /// </summary>
        public virtual int MaxSendMessageLength
        {
            get { return EnvelopeFormatter.BufferSize; }
        }

        /// <summary>
        /// Handles a received message.
        /// </summary>
        public void OnReceivedMessage(byte[] buffer, int length)
        {
            int id = EnvelopeFormatter.ReadIntFromByteArray(buffer);

            // The message buffer contains the message id before the data
            OnReceivedPackage(id, buffer, EnvelopeFormatter.MessageIdLength, length - EnvelopeFormatter.MessageIdLength);
        }

        /// <summary>
        /// Generate the next messag id.
        /// </summary>
        /// <returns>The message id.</returns>
        protected static int NextMessageId()
        {
            // Message ID consists of following bits:
            // - 16 higher bits:    unique process ID
            // - 16 lower bits:     auto increment

            // Adding the process ID to this ID makes it easier to
            // diagnose problems in the transporter, if several processes
            // are connected with the same proxy.
            int id = EnvelopeFormatter.ProcessId << 16;

            // Make sure that incrementing is thread-safe and that
            // the value that is going to be returned is the same as incremented.
            id |= Interlocked.Increment(ref _messageId) & 0xffff;
            return id;
        }

        /// <summary>
        /// Release unmanagement resource or all resources if invoked from rider method <c>Dispose</c>.
        /// </summary>
        /// <param name="disposing">Dose invoked from <c>Dispose</c>?</param>
        protected virtual void Dispose(bool disposing)
        {
        }

        /// <summary>
        /// Send a package.
        /// </summary>
        /// <param name="id">The package id.</param>
        /// <param name="buffer">The buffer that contains the package.</param>
        /// <param name="offset">The offset of the buffer.</param>
        /// <param name="count">The data size of the message.</param>
        protected void SendPackage(int id, byte[] buffer, int offset, int count)
        {
            lock (_writeBufferLock)
            {   
                EnvelopeFormatter.WriteIntToByteArray(_writeBuffer, id);
                Buffer.BlockCopy(buffer, offset, _writeBuffer, EnvelopeFormatter.MessageIdLength, count);

                _sendMessageHandler(_writeBuffer, 0, count + EnvelopeFormatter.MessageIdLength);
            }
        }

        /// <summary>
        /// Serialize a <c>TransporterEnvelope</c> to a <c>MemoryStream</c>
        /// </summary>
        /// <param name="stream">The <c>MemoryStream</c> that receive the serialized binary data.</param>
        /// <param name="envelope">The <c>TransporterEnvelope</c> instance to be serialized.</param>
        protected static void SerializeEnvelope(Stream stream, TransporterEnvelope envelope)
        {
            BinaryFormatter formatter = new BinaryFormatter();

            formatter.Serialize(stream, envelope);
        }

        /// <summary>
        /// Deserialize a <c>MemoryStream</c> to a <c>TransporterEnvelope</c>.
        /// </summary>
        /// <param name="stream">The memory stream.</param>
        protected void DeserializeEnvelope(Stream stream)
        {
            BinaryFormatter formatter = new BinaryFormatter();
            formatter.Binder = new EnvelopeBinder();

            // Get the transporter envelope.
            TransporterEnvelope envelope = (TransporterEnvelope)formatter.Deserialize(stream);

            // Invoke the received envelope handler
            _receivedEnvelopeHandler(envelope);
        }

        /// <summary>
        /// Write Int32 value to a byte array.
        /// </summary>
        /// <param name="buffer">The destination of the binary data.</param>
        /// <param name="value">The value to be written.</param>
        private static void WriteIntToByteArray(byte[] buffer, int value)
        {
            buffer[0] = (byte)((value >> 24) & 0xFF);
            buffer[1] = (byte)((value >> 16) & 0xFF);
            buffer[2] = (byte)((value >> 8) & 0xFF);
            buffer[3] = (byte)(value & 0xFF);
        }

        /// <summary>
        /// Read Int32 value from a byte array.
        /// </summary>
        /// <param name="buffer">The binary data.</param>
        /// <returns>The value that read from the byte array.</returns>
        private static int ReadIntFromByteArray(byte[] buffer)
        {
            int value = buffer[0];
            value = (value << 8) | buffer[1];
            value = (value << 8) | buffer[2];
            value = (value << 8) | buffer[3];

            return value;
        }

        /// <summary>
        /// Binds only the types a <c>TransporterEnvelope</c> is made of, so that received data builds no other object.
        /// </summary>
        private sealed class EnvelopeBinder : SerializationBinder
        {
            private static readonly Type[] EnvelopeTypes = { typeof(TransporterEnvelope), typeof(BinaryManager), typeof(List<byte[]>) };

            public override Type BindToType(string assemblyName, string typeName)
            {
                foreach (Type type in EnvelopeTypes)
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
