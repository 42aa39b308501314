using System.Runtime.CompilerServices;

// The FDT version runtimes, the FDT1-from-FDT2 interop and the tests use the core's internal types (the parts
// were built as one product; see RUNTIME-LAYOUT.md).
[assembly: InternalsVisibleTo("RuntimeFrame.DtmRuntime.FdtVersions.Fdt1")]
[assembly: InternalsVisibleTo("RuntimeFrame.DtmRuntime.FdtVersions.Fdt2")]
[assembly: InternalsVisibleTo("RuntimeFrame.DtmRuntime.FdtVersions.Fdt3")]
[assembly: InternalsVisibleTo("MelmeNix.DtmInterop.Fdt1From2")]
[assembly: InternalsVisibleTo("MelmeNix.DtmInterop.Fdt2From1")]
[assembly: InternalsVisibleTo("MelmeNix.Runtime.Utilities.Fdt1")]
[assembly: InternalsVisibleTo("MelmeNix.Runtime.Tests")]
