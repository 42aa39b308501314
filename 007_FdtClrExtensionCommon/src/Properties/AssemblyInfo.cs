using System.Runtime.CompilerServices;

// The surrogate client (Fdt.ClrExtension.Clr2Proxy) and the host process share the internal
// transport, object table pieces and native methods of this assembly.
[assembly: InternalsVisibleTo("Fdt.ClrExtension.Clr2Proxy")]
[assembly: InternalsVisibleTo("Fdt.ClrExtension.HostProcess")]
[assembly: InternalsVisibleTo("ClrExtension.Tests")]
