// Namespaces that files of the FDT2-from-1 interop import but whose types they do not use: declared here so that the
// imports resolve.
namespace Fdt.Exceptions
{
}

namespace Fdt.Diagnostic
{
}

namespace Fdt.Enums
{
}

namespace Fdt.Dtm.Hardware
{
}

namespace Fdt.Dtm.Function
{
}

namespace Fdt.Dtm.Device
{
}

namespace Fdt.Dtm.Communication
{
}

namespace MelmeNix.Common
{
}

namespace MelmeNix.DtmInterop.Utilities.ErrorHandling
{
}
