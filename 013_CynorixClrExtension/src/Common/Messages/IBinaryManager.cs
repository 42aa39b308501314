/*
 * Stores byte arrays under integer indices and returns them by index.
 */
namespace Fdt.ClrExtension.Common.Messages
{
  public interface IBinaryManager
  {
    int SaveBinary(byte[] data);
    byte[] LoadBinary(int index);
  }
}
