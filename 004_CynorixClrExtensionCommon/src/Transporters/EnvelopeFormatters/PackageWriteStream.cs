/*
 * Collects serialised bytes in a buffer of maxDataLength bytes and passes each full buffer to the
 * send handler under one package id, so a message leaves as a sequence of same-id packages. Flush
 * sends a partly filled buffer, and Dispose flushes, so the tail of a message leaves when the
 * stream is closed. Only writing is supported; every other stream member throws
 * NotSupportedException.
 */
namespace Fdt.ClrExtension.Common.Transporters.EnvelopeFormatters
{
    using System;
    using System.IO;

    internal sealed class PackageWriteStream : Stream
    {
        private readonly int _packageId;
        private readonly int _maxDataLength;
        private readonly SendPackageHandler _sendPackageHandler;

        private readonly byte[] _buffer;
        private int _position;

        public PackageWriteStream(int packageId, int maxDataLength, SendPackageHandler sendPackageHandler)
        {
            if (sendPackageHandler == null)
            {
                throw new ArgumentNullException("sendPackageHandler");
            }

            _packageId = packageId;
            _maxDataLength = maxDataLength;
            _sendPackageHandler = sendPackageHandler;

            _buffer = new byte[_maxDataLength];
            _position = 0;
        }

        #region Stream Implementation

        /// <summary>
        /// Does nothing when the buffer is empty, so a Dispose right after a full-buffer flush
        /// sends no empty package.
        /// </summary>
        public override void Flush()
        {
            if (_position > 0)
            {
                _sendPackageHandler(_packageId, _buffer, 0, _position);

                _position = 0;
            }
        }

        public override long Seek(long offset, SeekOrigin origin)
        {
            throw new NotSupportedException();
        }

        public override void SetLength(long value)
        {
            throw new NotSupportedException();
        }

        public override int Read(byte[] buffer, int offset, int count)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Example with a maxDataLength of 8188: writing 10000 bytes sends one 8188-byte package as
        /// soon as the buffer fills and keeps 1812 bytes until Flush or Dispose. A count of 0 does
        /// nothing.
        /// </summary>
        public override void Write(byte[] buffer, int offset, int count)
        {
            while (count > 0)
            {
                int actual = _maxDataLength - _position;
                if (actual > count)
                {
                    actual = count;
                }

                Buffer.BlockCopy(buffer, offset, _buffer, _position, actual);

                _position += actual;
                offset += actual;
                count -= actual;

                if (_position == _maxDataLength)
                {
                    Flush();
                }
            }
        }

        public override bool CanRead
        {
            get { return false; }
        }

        public override bool CanSeek
        {
            get { return false; }
        }

        public override bool CanWrite
        {
            get { return true; }
        }

        public override long Length
        {
            get { throw new NotSupportedException(); }
        }

        public override long Position
        {
            get
            {
                throw new NotSupportedException();
            }
            set
            {
                throw new NotSupportedException();
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                Flush();
            }

            base.Dispose(disposing);
        }

        #endregion
    }
}
