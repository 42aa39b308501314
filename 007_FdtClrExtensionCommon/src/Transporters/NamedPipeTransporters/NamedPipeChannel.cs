/*
 * Sends every message of the envelope formatter over a pipe stream as a 4-byte length followed by
 * its bytes, and reads such framed messages back on a background thread. A subclass must set Pipe
 * (server Start or client Connect) before StartListening, because the reader thread stops at once
 * on a null pipe. StartListening also creates the formatter, so SendMessage needs it to have run
 * first. Received envelopes are unpacked and passed to the request or response callback on the
 * reader thread.
 */
using System;
using System.IO;
using System.IO.Pipes;
using System.Threading;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.Transporters.EnvelopeFormatters;

namespace Fdt.ClrExtension.Common.Transporters.NamedPipeTransporters
{
  /// <summary>
  /// One end of a named pipe connection. Each message of the envelope formatter goes into the pipe
  /// as its length followed by its bytes; a thread of the channel reads the messages and hands the
  /// unpacked requests and responses on.
  /// </summary>
  internal abstract class NamedPipeChannel : ITransportChannel
  {
    /// <summary>
    /// A server id "abc" gives the pipe name "FdtClrExtension_abc"; both ends derive the name the
    /// same way.
    /// </summary>
    private const string PipeNamePrefix = "FdtClrExtension_";
    private const int LengthPrefixSize = 4;

    /// <summary>
    /// Keeps the length prefix and body of one message together when several threads send at once.
    /// </summary>
    private readonly object _writeLock = new object();
    private PackageEnvelopeFormatter _formatter;
    private Action<TransporterRequest> _requestReceived;
    private Action<TransporterResponse> _responseReceived;
    private Thread _readThread;

    protected PipeStream Pipe { get; set; }

    protected static string GetPipeName(string serverId)
    {
      return PipeNamePrefix + serverId;
    }

    public void StartListening(Action<TransporterRequest> requestReceived, Action<TransporterResponse> responseReceived)
    {
      _requestReceived = requestReceived;
      _responseReceived = responseReceived;
      _formatter = new PackageEnvelopeFormatter(WriteMessage, HandleReceivedEnvelope);

      _readThread = new Thread(ReadMessages)
      {
        Name = "CLR Extension Named Pipe Reader",
        IsBackground = true
      };
      _readThread.Start();
    }

    public void SendMessage(TransporterMessage message)
    {
      _formatter.SendEnvelope(TransporterEnvelope.Package(message));
    }

    public void Dispose()
    {
      Dispose(true);
    }

    protected virtual void Dispose(bool disposing)
    {
      if (disposing)
      {
        ClosePipe();
        if (_formatter != null)
        {
          _formatter.Dispose();
          _formatter = null;
        }
      }
    }

    protected void ClosePipe()
    {
      // Pipe is cleared before the stream is disposed, so a later write throws
      // ObjectDisposedException and the reader loop stops on the null check.
      var pipe = Pipe;
      Pipe = null;
      if (pipe != null)
      {
        pipe.Dispose();
      }
    }

    /// <summary>
    /// Runs on the read thread before the first message is read; the server waits for its client
    /// here.
    /// </summary>
    protected virtual void WaitForConnection()
    {
    }

    /// <summary>
    /// Called on the read thread when the other end has closed the pipe.
    /// </summary>
    protected virtual void OnDisconnected()
    {
    }

    private void WriteMessage(byte[] buffer, int offset, int count)
    {
      lock (_writeLock)
      {
        var pipe = Pipe;
        if (pipe == null)
        {
          throw new ObjectDisposedException(GetType().Name);
        }

        // Both ends write and read the length with BitConverter, so they agree on its byte order.
        pipe.Write(BitConverter.GetBytes(count), 0, LengthPrefixSize);
        pipe.Write(buffer, offset, count);
        pipe.Flush();
      }
    }

    private void ReadMessages()
    {
      try
      {
        WaitForConnection();

        var lengthBuffer = new byte[LengthPrefixSize];
        while (true)
        {
          var pipe = Pipe;
          // Ends the loop when the pipe was closed locally or the other end closed before a full
          // length prefix arrived.
          if (pipe == null || !ReadExactly(pipe, lengthBuffer, LengthPrefixSize))
          {
            break;
          }

          // A prefix holding 300 allocates a 300-byte buffer that must be filled completely before
          // it is handed on.
          int length = BitConverter.ToInt32(lengthBuffer, 0);
          var message = new byte[length];
          if (!ReadExactly(pipe, message, length))
          {
            break;
          }

          // The formatter calls back HandleReceivedEnvelope once it has put a whole envelope
          // together.
          _formatter.OnReceivedMessage(message, length);
        }
      }
      catch (IOException)
      {
      }
      catch (ObjectDisposedException)
      {
      }
      catch (InvalidOperationException)
      {
      }

      // Reached after end of stream or one of the caught exceptions; an exception of any other
      // type leaves the thread without this call.
      OnDisconnected();
    }

    /// <summary>
    /// Stream.Read may return fewer bytes than asked, so reading repeats until count bytes are in;
    /// a zero-byte read means end of stream and returns false.
    /// </summary>
    private static bool ReadExactly(Stream stream, byte[] buffer, int count)
    {
      int offset = 0;
      while (offset < count)
      {
        int read = stream.Read(buffer, offset, count - offset);
        if (read == 0)
        {
          return false;
        }
        offset += read;
      }
      return true;
    }

    private void HandleReceivedEnvelope(TransporterEnvelope envelope)
    {
      var message = envelope.Unpackage();
      var request = message as TransporterRequest;
      if (request != null)
      {
        _requestReceived(request);
      }
      else
      {
        // Every message that is not a request is handled as a response.
        _responseReceived((TransporterResponse)message);
      }
    }
  }
}
