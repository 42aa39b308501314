using System.Runtime.CompilerServices;

// The tests run the surrogate manager and its service host in the test process.
[assembly: InternalsVisibleTo("ClrExtension.Tests")]
