/*
 * Selects between the runtime frame assembly's folder and the entry assembly's folder.
 */
namespace MelmeNix.Runtime.ComponentImplementation.Utilities
{
    enum BaseFolder
    {
        RuntimeFrameAssemblyFolder,
        EntryAssemblyFolder
    }
}
