/*
 * Lets a reader thread consume package data while the receiving thread is still delivering it,
 * through a bounded cyclic buffer sized for eight packages. OnReceivedPackage blocks while the
 * buffer is full and Read blocks while it is empty. Two pooled ManualResetEvents, _canWrite and
 * _canRead, wake the other side, and _syncRoot keeps each buffer change and its event update
 * together. Only reading is supported; seeking, length, position and Write throw
 * NotSupportedException.
 */
namespace Fdt.ClrExtension.Common.Transporters.EnvelopeFormatters
{
    using System;
    using System.IO;
    using System.Threading;

    internal sealed class PackageReadStream : Stream
    {
        private const int PackageCount = 8;
        private readonly Pool<ManualResetEvent> _eventPool;

        private readonly CyclicBuffer _buffer;
        private ManualResetEvent _canRead;
        private ManualResetEvent _canWrite;
        private readonly object _syncRoot;
        
        /// <summary>
        /// Events come from a shared pool and may be in any state, so they are set explicitly:
        /// nothing to read, room to write.
        /// </summary>
        public PackageReadStream(int packageSize, Pool<ManualResetEvent> eventPool)
        {
            _buffer = new CyclicBuffer(packageSize * PackageCount);
            _eventPool = eventPool;

            _canRead = _eventPool.GetInstance();
            _canWrite = _eventPool.GetInstance();

            _syncRoot = new object();

            _canRead.Reset();
            _canWrite.Set();
        }

        /// <summary>
        /// Loops until all bytes are stored, writing as much as fits on each pass. Whether the
        /// buffer was empty is taken before writing, so a waiting reader is signalled on the change
        /// from empty to non-empty.
        /// </summary>
        public void OnReceivedPackage(byte[] buffer, int offset, int count)
        {
            while (count > 0)
            {
                // The buffer is fully. Wait util the consumer left some empty space.
                if (_buffer.CanWrite == false)
                {
                    _canWrite.WaitOne();
                }

                bool trigerRead;
                int result;
                lock (_syncRoot)
                {
                    trigerRead = !_buffer.CanRead;
                    result = _buffer.Write(buffer, offset, count);

                    offset += result;
                    count -= result;

                    // The reset and the set happen under _syncRoot together with the buffer
                    // change. Read does the same for the opposite event, so the event states match
                    // the buffer when the lock is released.
                    if (_buffer.CanWrite == false)
                    {
                        _canWrite.Reset();
                    }

                    if (trigerRead)
                    {
                        _canRead.Set();
                    }
                }
            }
        }

        #region Stream Implementation

        public override void Flush()
        {
        }

        public override long Seek(long offset, SeekOrigin origin)
        {
            throw new NotSupportedException();
        }

        public override void SetLength(long value)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Keeps reading until count bytes are delivered, so a request larger than the data
        /// received so far blocks until more arrives; count 0 returns 0 at once. After Dispose the
        /// event is null and the call throws InvalidOperationException.
        /// </summary>
        public override int Read(byte[] buffer, int offset, int count)
        {
            int total = 0;
            while (count > 0)
            {
                if (_canRead == null)
                {
                    throw new InvalidOperationException("The stream already disposed.");
                }

                // If the buffer is empty, wait util the writer writes something into the buffer.
                if (_buffer.CanRead == false)
                {
                    _canRead.WaitOne();
                }

                bool trigerWrite;
                int result;
                lock (_syncRoot)
                {
                    trigerWrite = !_buffer.CanWrite;
                    result = _buffer.Read(buffer, offset, count);

                    // Prepare the parameters for next read
                    offset += result;
                    count -= result;
                    total += result;

                    if (_buffer.CanRead == false)
                    {
                        _canRead.Reset();
                    }

                    if (trigerWrite)
                    {
                        _canWrite.Set();
                    }
                }
            }

            return total;
        }

        public override void Write(byte[] buffer, int offset, int count)
        {
            throw new NotSupportedException();
        }

        public override bool CanRead
        {
            get { return true; }
        }

        public override bool CanSeek
        {
            get { return false; }
        }

        public override bool CanWrite
        {
            get { return false; }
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

        /// <summary>
        /// Returns both events to the pool; the null check makes repeated disposal do nothing.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (_canRead != null)
                {
                    _eventPool.ReleaseInstance(_canRead);
                    _canRead = null;

                    _eventPool.ReleaseInstance(_canWrite);
                    _canWrite = null;
                }
            }

            base.Dispose(disposing);
        }

        #endregion

        /// <summary>
        /// Positions are running totals that only grow. A byte's slot is its position modulo _size,
        /// and write minus read is the filled amount, from 0 to _size.
        /// </summary>
        private class CyclicBuffer
        {
            private readonly int _size;
            private readonly byte[] _buffer;

            private int _positionRead;
            private int _positionWrite;

            private readonly object _syncRoot;
            public CyclicBuffer(int bufferSize)
            {
                _size = bufferSize;
                _buffer = new byte[_size];
                _syncRoot = new object();
            }

            public bool CanRead
            {
                get
                {
                    bool value;
                    lock (_syncRoot)
                    {
                        value = _positionWrite > _positionRead;
                    }

                    return value;
                }
            }

            public bool CanWrite
            {
                get
                {
                    bool value;
                    lock (_syncRoot)
                    {
                        value = _positionRead + _size > _positionWrite;
                    }

                    return value;
                }
            }

            public int Read(byte[] buffer, int offset, int count)
            {
                int result;
                
                lock (_syncRoot)
                {
                    int available = _positionWrite - _positionRead;
                    int actual = Math.Min(available, count);

                    // left is the starting slot. A positive right is the part that runs past the
                    // array end and is copied from slot 0.
                    int left = _positionRead % _size;
                    int right = (left + actual) - _size;
                    if (right > 0)
                    {
                        int actualLeft = actual - right;
                        Buffer.BlockCopy(_buffer, left, buffer, offset, actualLeft);
                        Buffer.BlockCopy(_buffer, 0, buffer, offset + actualLeft, right);
                    }
                    else
                    {
                        Buffer.BlockCopy(_buffer, left, buffer, offset, actual);
                    }

                    _positionRead += actual;

                    result = actual;
                }

                return result;
            }

            public int Write(byte[] buffer, int offset, int count)
            {
                int result;
                
                lock (_syncRoot)
                {
                    int available = _positionRead + _size - _positionWrite;
                    int actual = Math.Min(available, count);

                    int left = _positionWrite % _size;
                    // Example with _size 16, read at 4 and write at 14: 6 bytes are free, so a
                    // 10-byte request stores 6. Two go to slots 14 and 15, four go to slots 0 to
                    // 3, and write becomes 20.
                    int right = (left + actual) - _size;
                    if (right > 0)
                    {
                        int actualLeft = actual - right;
                        Buffer.BlockCopy(buffer, offset, _buffer, left, actualLeft);
                        Buffer.BlockCopy(buffer, offset + actualLeft, _buffer, 0, right);
                    }
                    else
                    {
                        Buffer.BlockCopy(buffer, offset, _buffer, left, actual);
                    }

                    _positionWrite += actual;

                    result = actual;
                }

                return result;
            }
        }
    }
}
