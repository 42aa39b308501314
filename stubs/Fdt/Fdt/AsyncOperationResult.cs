// Stand-in for the FDT 3 common components: result of an asynchronous operation (its value, its error, or cancelled).
namespace Fdt
{
    public class AsyncOperationResult<T>
    {
    }
}
