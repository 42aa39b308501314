namespace Fdt.ClrExtension.Common.Transporters
{
  /// <summary>
  /// Creates the two ends of a kind of connection.
  /// </summary>
  internal interface ITransportChannelProvider
  {
    ITransportServerChannel CreateServerChannel();

    ITransportClientChannel CreateClientChannel();
  }
}
