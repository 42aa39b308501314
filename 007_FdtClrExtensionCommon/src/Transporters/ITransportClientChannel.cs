namespace Fdt.ClrExtension.Common.Transporters
{
  /// <summary>
  /// The frame application end of a connection.
  /// </summary>
  internal interface ITransportClientChannel : ITransportChannel
  {
    void Connect(string serverId);

    void Disconnect();
  }
}
