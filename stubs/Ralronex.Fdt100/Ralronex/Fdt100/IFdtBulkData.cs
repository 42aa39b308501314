// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IFdtBulkData.
namespace Ralronex.Fdt100
{
    public interface IFdtBulkData
    {
        string GetInstanceRelatedPath(string instanceId);
        string GetProjectRelatedPath(string projectIdentifier);
    }
}
