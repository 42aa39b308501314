// Namespaces that files of the FDT1-from-2 interop import but whose types they do not use: declared here so that the
// imports resolve.
namespace MelmeNix.DtmInterop.Interfaces
{
}

namespace MelmeNix.DtmRuntime.Interfaces.Fdt1
{
}

namespace MelmeNix.Runtime.Interfaces.Fdt2
{
}
