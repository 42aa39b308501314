/*
 * Extends a scan result with raw XML, protocol info, identification entries and a flag for
 * protocol independence.
 */
namespace MelmeNix.Runtime
{
    public interface IScanResultFdt1 : IScanResult
    {
        string XmlScanResult { get; }
        string ProtocolInfo { get; }
        IScanIdentificationInfo[] ScanIdentificationInfos { get; }
        bool IsProtocolIndependent { get; }
    }
}
