using Fdt.ClrExtension.Common.Messages;

namespace Fdt.ClrExtension.Common.Transporters.EnvelopeFormatters
{
  /// <summary>
  /// Receives an envelope an envelope formatter has put back together.
  /// </summary>
  internal delegate void ReceivedEnvelopeHandler(TransporterEnvelope envelope);
}
