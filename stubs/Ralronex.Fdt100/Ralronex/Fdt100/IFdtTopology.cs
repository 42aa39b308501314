// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IFdtTopology.
namespace Ralronex.Fdt100
{
    /// <summary>
    /// Unlike the imported COM interface, this stub has no ComImport or Guid, so it is a plain .NET
    /// interface.
    /// </summary>
    public interface IFdtTopology
    {
        IDtm GetDtmForSystemTag(string systemTag);
        bool DeleteChild(string docHandle, string deviceTag);
        bool MoveChild(string docHandle, string deviceTag);
        bool ReleaseDtmForSystemTag(string systemTag);
        string CreateChild(string docHandle, string busMasterDeviceTag);
        string GetChildNodes(string docHandle, string busMasterDeviceTag);
        string GetDtmInfoList();
        string GetParentNodes(string docHandle);
    }
}
