/*
 * Opens a client stream to the local pipe named after the server id, waits up to 30 seconds for
 * the server, and sets Pipe only after the connection succeeds.
 */
using System.IO.Pipes;

namespace Fdt.ClrExtension.Common.Transporters.NamedPipeTransporters
{
  /// <summary>
  /// The frame application end of the named pipe.
  /// </summary>
  internal class NamedPipeClientChannel : NamedPipeChannel, ITransportClientChannel
  {
    private const int ConnectTimeoutMs = 30000;

    public void Connect(string serverId)
    {
      var pipe = new NamedPipeClientStream(".", GetPipeName(serverId), PipeDirection.InOut);
      pipe.Connect(ConnectTimeoutMs);
      Pipe = pipe;
    }

    public void Disconnect()
    {
      ClosePipe();
    }
  }
}
