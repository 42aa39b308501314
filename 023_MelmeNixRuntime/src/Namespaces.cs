// Namespaces that files of the runtime import but whose types they do not use: declared here so that the imports
// resolve.
namespace Fdt.Runtime
{
}

namespace Fdt.Dtm.Gui
{
}

namespace Fdt.InteractionManager.Interfaces
{
}

namespace MelmeNix.Runtime.FdtInterop.LoggingExtensions
{
}

namespace MelmeNix.Runtime.ComponentImplementation.Utilities.Fdt3
{
}

namespace MelmeNix.Common.Logging
{
}

namespace Fdt.Exceptions
{
}

namespace FDTCommon.Settings
{
}

namespace MelmeNix.Trace
{
}

namespace MelmeNix.References
{
}

namespace MelmeNix.Runtime.Registration
{
}

namespace MelmeNix.Runtime.LogbookManagement
{
}

namespace MelmeNix.Runtime.ExtensionMethods
{
}

namespace MelmeNix.Runtime.ComponentImplementation.Tools
{
}

namespace MelmeNix.Runtime.Data.DocumentVersions
{
}

namespace MelmeNix.DtmRuntime.Common
{
}

namespace MelmeNix.DtmRuntime.ImportExport
{
}


namespace RuntimeFrame.Globals
{
}

namespace RuntimeFrame.Interfaces
{
}
