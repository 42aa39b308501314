using System.Runtime.CompilerServices;

// The tests talk to a surrogate manager through the proxy's own channel.
[assembly: InternalsVisibleTo("ClrExtension.Tests")]
