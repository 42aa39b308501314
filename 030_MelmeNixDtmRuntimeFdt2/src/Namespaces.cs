// Namespaces that files of the FDT 2 runtime import but whose types they do not use: declared here so that the
// imports resolve.
namespace Fdt.Common
{
}

namespace Fdt.Core
{
}

namespace Fdt.InteractionManager
{
}

namespace Fdt.Dtm.Infrastructure
{
}

namespace Fdt.Frame.Messages
{
}

namespace Fdt.ClrExtension.Interfaces
{
}

namespace Fdt.AppDomainExtension
{
}

namespace MelmeNix.DtmInterop.Interfaces
{
}

namespace MelmeNix.DtmRuntime.Interfaces
{
}

namespace MelmeNix.Runtime.Internal
{
}

namespace MelmeNix.Runtime.Utilities.IoC
{
}

namespace MelmeNix.Runtime.ComponentImplementation.IO
{
}

namespace MelmeNix.DtmRuntime.Fdt2.Frame.ImportExport
{
}
