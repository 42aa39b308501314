using System;
using Fdt.ClrExtension.Common.Messages;

namespace Fdt.ClrExtension.Common.Transporters
{
  /// <summary>
  /// One end of the connection between the frame application and the host process: it sends
  /// messages and hands received requests and responses to the transporter.
  /// </summary>
  internal interface ITransportChannel : IDisposable
  {
    void StartListening(Action<TransporterRequest> requestReceived, Action<TransporterResponse> responseReceived);

    void SendMessage(TransporterMessage message);
  }
}
