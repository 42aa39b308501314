using System.Runtime.CompilerServices;

// the FDT 1.2 runtime's tests (the XML converters and the persistence are internal)
[assembly: InternalsVisibleTo("MelmeNix.DtmRuntime.Fdt1.Tests")]

// the FDT2-from-1 interop (026) holds its DTM containers' client references with the runtime's ReferenceHolder
[assembly: InternalsVisibleTo("MelmeNix.DtmInterop.Fdt2From1")]
