namespace Fdt.ClrExtension.Common.Transporters.EnvelopeFormatters
{
  /// <summary>
  /// Sends one message (message id followed by data) over the channel.
  /// </summary>
  internal delegate void SendMessageHandler(byte[] buffer, int offset, int count);
}
