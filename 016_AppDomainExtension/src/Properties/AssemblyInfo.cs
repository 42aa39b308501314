using System.Runtime.CompilerServices;

// The host process (part 007) builds its client windows with the same keyboard input site.
[assembly: InternalsVisibleTo("Fdt.ClrExtension.HostProcess")]
