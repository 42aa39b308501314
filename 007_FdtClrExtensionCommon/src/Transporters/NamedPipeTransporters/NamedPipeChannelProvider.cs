namespace Fdt.ClrExtension.Common.Transporters.NamedPipeTransporters
{
  /// <summary>
  /// Connects the frame application and the host process through a named pipe.
  /// </summary>
  internal class NamedPipeChannelProvider : ITransportChannelProvider
  {
    public ITransportServerChannel CreateServerChannel()
    {
      return new NamedPipeServerChannel();
    }

    public ITransportClientChannel CreateClientChannel()
    {
      return new NamedPipeClientChannel();
    }
  }
}
