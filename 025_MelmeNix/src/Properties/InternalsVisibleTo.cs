using System.Runtime.CompilerServices;

// the FDT 1.2 runtime's tests (the FDT1-from-2 interop's DTM information transformation is internal)
[assembly: InternalsVisibleTo("MelmeNix.DtmRuntime.Fdt1.Tests")]
