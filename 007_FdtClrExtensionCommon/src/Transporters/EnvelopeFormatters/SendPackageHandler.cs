namespace Fdt.ClrExtension.Common.Transporters.EnvelopeFormatters
{
  /// <summary>
  /// Sends one package of a message under the message's package id.
  /// </summary>
  internal delegate void SendPackageHandler(int id, byte[] buffer, int offset, int count);
}
