// Namespaces that files of the FDT 3 runtime import but whose types they do not use: declared here so that the
// imports resolve.
namespace Fdt.Frame.Network
{
}

namespace Fdt.Frame.ExtensionMethods
{
}

namespace Fdt.Frame.Operations
{
}

namespace Fdt.Frame.Communication
{
}

namespace Fdt.Frame.Storage.UIElements
{
}

namespace Fdt.Frame.Persistence
{
}

namespace Fdt3.Extensions
{
}

namespace Fdt.Dtm.Data
{
}

namespace Fdt.Dtm.EquipmentModel
{
}

namespace Fdt.Dtm.UI
{
}

namespace Fdt.Utilities
{
}

namespace Fdt.Datatype
{
}

namespace Fdt.Dtm.Network.Dataset
{
}

namespace ElveLin.DtmInterop.Interfaces
{
}

namespace MelmeNix.DtmRuntime.Fdt3.Contracts
{
}

namespace MelmeNix.DtmRuntime.Fdt3.Data
{
}

namespace MelmeNix.DtmRuntime.Fdt3.Callback.Functions
{
}

namespace MelmeNix.DtmRuntime.Fdt3.Registry
{
}

namespace MelmeNix.Interfaces.Fdt3.ApplicationModel.Management
{
}

namespace MelmeNix.Frame.Ui
{
}

namespace MelmeNix.DtmInterop.Interfaces
{
}

namespace MelmeNix.DtmRuntime.Fdt3.Utilities
{
}

// Imported by DtmObjectFdt3.cs / DtmRuntimeFactoryProjectScopeFdt3.cs / EnvCommChannelContainerFdt3.cs; nothing of
// them is used and no part of this repository declares them (under any name).
namespace RuntimeFrame.Utilities.Common { }
namespace RuntimeFrame.Utilities.Common.Messaging { }
namespace MelmeNix.Runtime.Common { }
namespace MelmeNix.DtmRuntime.Common { }
