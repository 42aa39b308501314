// Stand-in for the COM type library of the native DLL RuntimeFrame.NativeUtilities: a marshalled COM interface
// that carries the reference to the COM object itself.
namespace Interop.NativeUtilities
{
    public class COMInterfaceMarshal
    {
        public COMInterfaceMarshal(object comObjectRef)
        {
            COMObjectRef = comObjectRef;
        }

        public object COMObjectRef { get; private set; }
    }
}
