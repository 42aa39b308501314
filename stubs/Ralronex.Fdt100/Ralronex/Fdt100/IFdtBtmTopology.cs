// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IFdtBtmTopology.
namespace Ralronex.Fdt100
{
    /// <summary>
    /// Unlike the imported COM interface, this stub has no ComImport or Guid, so it is a plain .NET
    /// interface.
    /// </summary>
    public interface IFdtBtmTopology
    {
        IBtm GetBtmForSystemTag(string systemTag);
        bool DeleteChild(string docHandle, string btmTag);
        bool MoveChild(string docHandle, string btmTag);
        bool ReleaseBtmForSystemTag(string systemTag);
        string CreateChild(string docHandle, string busMasterBtmTag);
        string GetBtmInfoList();
        string GetChildNodes(string docHandle, string busMasterBtmTag);
        string GetParentNodes(string docHandle);
    }
}
