/*
 * Hands data from a producer calling OnReceivedPackage to a consumer calling Read through a ring
 * buffer eight packages long. Either side blocks when the buffer is full or empty. Two pooled
 * ManualResetEvents carry that state across threads: _canRead is set while data is waiting and
 * _canWrite while space is free. Both are changed under _syncRoot right after each copy. Read
 * returns only once count bytes have been copied, not as soon as some are available. Dispose
 * returns both events to the pool, after which Read throws.
 */
using System;
using System.IO;
using System.Threading;

namespace Fdt.ClrExtension.Common.Transporters.EnvelopeFormatters
{
  internal sealed class PackageReadStream : Stream
  {
    /// <summary>
    /// Ring capacity in packages; for example, a package size of 8192 gives a 65536-byte ring.
    /// </summary>
    private const int PackageCount = 8;

    private readonly Pool<ManualResetEvent> _eventPool;

    private readonly CyclicBuffer _buffer;

    private ManualResetEvent _canRead;
    private ManualResetEvent _canWrite;

    private readonly object _syncRoot;

    public PackageReadStream(int packageSize, Pool<ManualResetEvent> eventPool)
    {
      _buffer = new CyclicBuffer(packageSize * PackageCount);
      _eventPool = eventPool;

      _canRead = _eventPool.GetInstance();
      _canWrite = _eventPool.GetInstance();
      _syncRoot = new object();

      // Starts empty, so readers wait and the first writer passes straight through.
      _canRead.Reset();
      _canWrite.Set();
    }

    /// <summary>
    /// Loops until every byte is stored, waiting on _canWrite whenever the ring is full, so a
    /// producer stays blocked for as long as nothing is read.
    /// </summary>
    public void OnReceivedPackage(byte[] buffer, int offset, int count)
    {
      while (count > 0)
      {
        if (!_buffer.CanWrite)
        {
          _canWrite.WaitOne();
        }

        lock (_syncRoot)
        {
          // _canRead only needs setting when the ring was empty before this write; otherwise it is
          // already set.
          var readWasFalse = !_buffer.CanRead;
          var countWritten = _buffer.Write(buffer, offset, count);
          offset += countWritten;
          count -= countWritten;

          if (!_buffer.CanWrite)
          {
            _canWrite.Reset();
          }

          if (readWasFalse)
          {
            _canRead.Set();
          }
        }
      }
    }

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
    /// Keeps copying until count bytes have been read, waiting on _canRead while the ring is empty.
    /// Asking for more bytes than will ever arrive therefore blocks indefinitely. The disposed
    /// check runs on every pass.
    /// </summary>
    public override int Read(byte[] buffer, int offset, int count)
    {
      var total = 0;

      while (count > 0)
      {
        if (_canRead == null)
        {
          throw new InvalidOperationException("The stream already disposed.");
        }

        if (!_buffer.CanRead)
        {
          _canRead.WaitOne();
        }

        lock (_syncRoot)
        {
          // Mirrors the producer: _canWrite is set only if the ring was full before this read
          // freed space.
          var writeWasFalse = !_buffer.CanWrite;

          var countRead = _buffer.Read(buffer, offset, count);
          offset += countRead;
          count -= countRead;
          total += countRead;

          if (!_buffer.CanRead)
          {
            _canRead.Reset();
          }

          if (writeWasFalse)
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
      get { throw new NotSupportedException(); }
      set { throw new NotSupportedException(); }
    }

    protected override void Dispose(bool disposing)
    {
      if (disposing && _canRead != null)
      {
        _eventPool.ReleaseInstance(_canRead);
        _canRead = null;
        _eventPool.ReleaseInstance(_canWrite);
        _canWrite = null;
      }

      base.Dispose(disposing);
    }

    /// <summary>
    /// _positionRead and _positionWrite count all bytes ever read and written rather than holding
    /// indexes. The slot is the position modulo _size, and write minus read, kept between 0 and
    /// _size, is the number of bytes held.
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
          bool result;
          lock (_syncRoot)
          {
            // Data is waiting whenever writes are ahead of reads.
            result = _positionWrite > _positionRead;
          }
          return result;
        }
      }

      public bool CanWrite
      {
        get
        {
          bool result;
          lock (_syncRoot)
          {
            // Space is free while fewer than _size bytes are held.
            result = _positionRead + _size > _positionWrite;
          }
          return result;
        }
      }

      public int Read(byte[] buffer, int offset, int count)
      {
        int total;
        lock (_syncRoot)
        {
          // Example with _size 16, read 10, write 20 and count 8: 10 bytes are available, total is
          // 8, readOffset is 10 and excess is 2. So 6 bytes come from slots 10 to 15 and 2 from
          // slots 0 and 1.
          var available = _positionWrite - _positionRead;
          total = Math.Min(available, count);
          var readOffset = _positionRead % _size;
          var excess = readOffset + total - _size;

          if (excess > 0)
          {
            var firstCount = total - excess;
            Buffer.BlockCopy(_buffer, readOffset, buffer, offset, firstCount);
            Buffer.BlockCopy(_buffer, 0, buffer, offset + firstCount, excess);
          }
          else
          {
            Buffer.BlockCopy(_buffer, readOffset, buffer, offset, total);
          }

          _positionRead += total;
        }

        return total;
      }

      public int Write(byte[] buffer, int offset, int count)
      {
        int total;
        lock (_syncRoot)
        {
          // Example with _size 16, read 4, write 14 and count 10: free space is 6, total is 6,
          // writeOffset is 14 and excess is 4. So 2 bytes go to slots 14 and 15 and 4 to slots 0
          // to 3, and the caller loops for the remaining 4.
          var freeSpace = _positionRead + _size - _positionWrite;
          total = Math.Min(freeSpace, count);
          var writeOffset = _positionWrite % _size;
          var excess = writeOffset + total - _size;
          if (excess > 0)
          {
            var firstCount = total - excess;
            Buffer.BlockCopy(buffer, offset, _buffer, writeOffset, firstCount);
            Buffer.BlockCopy(buffer, offset + firstCount, _buffer, 0, excess);
          }
          else
          {
            Buffer.BlockCopy(buffer, offset, _buffer, writeOffset, total);
          }

          _positionWrite += total;
        }

        return total;
      }
    }
  }
}
