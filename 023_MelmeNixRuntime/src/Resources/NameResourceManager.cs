using System.Globalization;
using System.Resources;

namespace MelmeNix.Runtime.Resources
{
    /// <summary>
    /// Resource manager of the runtime's resource classes. The resource files (.resx) are not part of the sources:
    /// each text answers with its own resource name, objects are absent.
    /// </summary>
    internal sealed class NameResourceManager : ResourceManager
    {
        public NameResourceManager(string baseName, System.Reflection.Assembly assembly)
            : base(baseName, assembly)
        {
        }

        public override string GetString(string name)
        {
            return name;
        }

        public override string GetString(string name, CultureInfo culture)
        {
            return name;
        }

        public override object GetObject(string name)
        {
            return null;
        }

        public override object GetObject(string name, CultureInfo culture)
        {
            return null;
        }
    }
}
