// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IFdtChannelActiveXInformation.
namespace Ralronex.Fdt100
{
    public interface IFdtChannelActiveXInformation
    {
        string GetChannelActiveXProgId(string functionCall);
        string GetChannelFunctions(string operationState);
    }
}
