// Stand-in for the COM type library of the native DLL RuntimeFrame.NativeUtilities: registers an interface that
// the FDT 1.2 surrogate processes shall marshal.
using System;

namespace Interop.NativeUtilities
{
    public interface IFdt1PrivateInterfaceRegister
    {
        void RegisterPrivateInterface(Guid interfaceId);
    }
}
