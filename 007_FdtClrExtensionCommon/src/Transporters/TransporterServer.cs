/*
 * Adds the server side to TransporterBase. It gets a server channel from the channel provider,
 * starts it under a generated or preset id, forwards the channel's ClientDisconnected event and
 * listens on it for requests. StopServer disposes the whole transporter: it unsubscribes, shuts
 * down and disposes the channel, then runs the base cleanup.
 */
using System;

namespace Fdt.ClrExtension.Common.Transporters
{
  internal abstract class TransporterServer<TLocalService> : TransporterBase
  {
    private ITransportServerChannel _serverChannel;

    protected TransporterServer(TLocalService localService)
    {
      Trace("cons");
      LocalService = localService;
    }

    protected TLocalService LocalService { get; private set; }

    public string StartServer()
    {
      Trace("StartServer");
      var channelProvider = GetChannelProvider();
      _serverChannel = channelProvider.CreateServerChannel();
      _serverChannel.ClientDisconnected += OnClientDisconnected;
      // Start returns the generated server id, which is handed to the caller once listening has
      // begun.
      var serverId = _serverChannel.Start();

      StartListening(_serverChannel);

      return serverId;
    }

    public void StartServer(string presetServerId)
    {
      Trace("StartServer");
      var channelProvider = GetChannelProvider();

      _serverChannel = channelProvider.CreateServerChannel();
      // Here the caller supplies the id, and there is no return value to keep.
      _serverChannel.Start(presetServerId);
      _serverChannel.ClientDisconnected += OnClientDisconnected;

      StartListening(_serverChannel);

    }

    public void StopServer()
    {
      Trace("StopServer");
      // Stopping is Dispose, so it also releases the base class's thread group and event pool.
      Dispose();
    }

    public event Action ClientDisconnected;

    protected override void Dispose(bool disposing)
    {
      Trace("Dispose");
      if (disposing)
      {
        StopServerChannel();
      }
      base.Dispose(disposing);
    }

    /// <summary>
    /// Empty, so every trace call in the class has no effect.
    /// </summary>
    private static void Trace(string format, params object[] args)
    {
    }

    private void StopServerChannel()
    {
      if (_serverChannel != null)
      {
        _serverChannel.ClientDisconnected -= OnClientDisconnected;
        _serverChannel.Shutdown();
        _serverChannel.Dispose();
        _serverChannel = null;
      }
    }

    private void OnClientDisconnected()
    {
      Trace("OnClientDisconnected");

      // Copied to a local so an unsubscribe between the null check and the call cannot leave a
      // null delegate to invoke.
      var handler = ClientDisconnected;
      if (handler != null)
      {
        handler();
      }
    }
  }
}
