// Namespaces that files of the FDT 1.2 runtime import but whose types they do not use: declared here so that the
// imports resolve.
namespace MelmeNix.IOHandler.IOHandler
{
}

namespace MelmeNix.Runtime.Constants
{
}

namespace MelmeNix.DtmRuntime.Fdt1.Extensions
{
}

namespace MelmeNix.Runtime.ToolkitFunctions
{
}

namespace MelmeNix.DtmRuntime.Interfaces.Fdt1
{
}

namespace MelmeNix.DtmRuntime.Fdt1.Utilities
{
}

namespace Ralronex.base200
{
}

namespace Ralronex.Common.Definitions
{
}

namespace MelmeNix.Runtime.Utilities.XML
{
}

namespace MelmeNix.Runtime.Utilities.Validation
{
}

namespace MelmeNix.Runtime.Persistence.Xml.Enums
{
}

namespace MelmeNix.Runtime.Persistence.Utilities
{
}

namespace MelmeNix.Runtime.Interfaces.Exceptions
{
}

namespace MelmeNix.Runtime.Fdt1
{
}

namespace MelmeNix.Runtime.Extensions
{
}

namespace MelmeNix.Runtime.Collections
{
}

namespace MelmeNix.Interfaces.Fdt1
{
}

namespace MelmeNix.FdtRuntime.Common
{
}


namespace MelmeNix.DtmRuntime.Resources
{
}

namespace MelmeNix.DtmRuntime.Interfaces
{
}

namespace MelmeNix.DtmRuntime.Fdt1.Internal
{
}

namespace MelmeNix.DtmRuntime.Fdt1.Data
{
}

namespace MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.Serialization.Schemas
{
}

namespace MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.Serialization.DataContainer
{
}

namespace MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.DataContainer
{
}

namespace MelmeNix.DtmRuntime.Fdt1.Communication
{
}

namespace MelmeNix.DtmRuntime.Fdt1.AnyGui
{
}

namespace MelmeNix.DtmRuntime.Communication
{
}

namespace MelmeNix.DtmRuntime.Common.Utilities
{
}

namespace MelmeNix.DtmRuntime.Common.BusinessLogic
{
}

namespace MelmeNix.DtmInterop.Interfaces
{
}

namespace Fdt.Frame.AnyGuiInfo
{
}

namespace Fdt.Dtm.UOD
{
}

namespace Fdt.Dtm.Container
{
}

namespace FDTv2_0
{
}
