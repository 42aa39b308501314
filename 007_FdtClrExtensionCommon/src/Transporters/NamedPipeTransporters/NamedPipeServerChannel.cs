/*
 * Creates a byte-mode server pipe with at most one instance, named after a given or newly
 * generated GUID server id that the client passes to Connect. The reader thread blocks in
 * WaitForConnection until the client attaches, and ClientDisconnected is raised on that thread
 * once reading ends.
 */
using System;
using System.IO.Pipes;

namespace Fdt.ClrExtension.Common.Transporters.NamedPipeTransporters
{
  /// <summary>
  /// The host process end of the named pipe; it serves one client.
  /// </summary>
  internal class NamedPipeServerChannel : NamedPipeChannel, ITransportServerChannel
  {
    public event Action ClientDisconnected;

    public string Start()
    {
      // The "D" format gives 32 hex digits in hyphenated groups.
      var serverId = Guid.NewGuid().ToString("D");
      Start(serverId);
      return serverId;
    }

    public void Start(string serverId)
    {
      Pipe = new NamedPipeServerStream(GetPipeName(serverId), PipeDirection.InOut, 1, PipeTransmissionMode.Byte);
    }

    public void Shutdown()
    {
      ClosePipe();
    }

    protected override void WaitForConnection()
    {
      var pipe = (NamedPipeServerStream)Pipe;
      if (pipe != null)
      {
        pipe.WaitForConnection();
      }
    }

    protected override void OnDisconnected()
    {
      var handler = ClientDisconnected;
      if (handler != null)
      {
        handler();
      }
    }
  }
}
