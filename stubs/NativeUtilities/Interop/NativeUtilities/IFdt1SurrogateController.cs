// Stand-in for the COM type library of the native DLL RuntimeFrame.NativeUtilities: the controller of an FDT 1.2
// surrogate process, which creates the COM DTMs (and their user interfaces) inside that process.
using System;

namespace Interop.NativeUtilities
{
    public interface IFdt1SurrogateController
    {
        int ProcessId { get; }

        void Init(string browserPolicySettings, string caCertFile, string crlFile);

        void RegisterPrivateInterface(Guid interfaceId);

        object CreateDtmInstance(string progId);

        object CreateInstance(string progId);

        IFdtUiHost CreateDtmUiInstance(string progId);

        bool CheckDtmReleased(object dtm);

        string ApplyPrivateStyleSheet(string xml);
    }
}
