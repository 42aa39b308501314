using System;

namespace Fdt.ClrExtension.Common.Transporters
{
  /// <summary>
  /// The host process end of a connection; the client connects to it by its server id.
  /// </summary>
  internal interface ITransportServerChannel : ITransportChannel
  {
    event Action ClientDisconnected;

    string Start();

    void Start(string serverId);

    void Shutdown();
  }
}
