/*
 * Implemented by objects that move binary payloads to and from a manager.
 */
namespace Fdt.ClrExtension.Common.Messages
{
  public interface IBinaryProvider
  {
    void SaveBinary(IBinaryManager manager);
    void LoadBinary(IBinaryManager manager);
  }
}
