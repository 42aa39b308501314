// Stand-in for the Windows SDK enumeration STGTY (objidl.h), which the .NET Framework does not declare: the kind of a
// structured storage element, reported by IStream.Stat.
namespace System.Runtime.InteropServices
{
    internal enum STGTY
    {
        STGTY_STORAGE = 1,
        STGTY_STREAM = 2,
        STGTY_LOCKBYTES = 3,
        STGTY_PROPERTY = 4
    }
}
