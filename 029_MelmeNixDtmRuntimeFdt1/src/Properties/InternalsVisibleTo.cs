using System.Runtime.CompilerServices;

// the FDT 1.2 runtime's tests (the XML converters and the persistence are internal)
[assembly: InternalsVisibleTo("MelmeNix.DtmRuntime.Fdt1.Tests")]
