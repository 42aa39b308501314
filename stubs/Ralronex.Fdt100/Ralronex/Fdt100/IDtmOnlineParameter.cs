// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IDtmOnlineParameter.
namespace Ralronex.Fdt100
{
    public interface IDtmOnlineParameter
    {
        bool UploadRequest(string invokeId, string parameterPath);
        bool DownloadRequest(string invokeId, string parameterPath);
        bool CancelAction(string invokeId);
    }
}
