using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.Resources;

namespace MelmeNix.DtmInterop.Fdt1From2
{
    [GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
    [DebuggerNonUserCode]
    internal class FdtInteropResources
    {
        private static ResourceManager resourceMan;

        private static CultureInfo resourceCulture;

        internal FdtInteropResources()
        {
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                {
                    resourceMan = new ResourceManager("RuntimeFrame.Fdt2InteropWrapper.FdtInteropResources", typeof(FdtInteropResources).Assembly);
                }

                return resourceMan;
            }
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static CultureInfo Culture
        {
            get
            {
                return resourceCulture;
            }
            set
            {
                resourceCulture = value;
            }
        }

        internal static string Fdt1InteropDtm001
        {
            get
            {
                return ResourceManager.GetString("Fdt1InteropDtm001", resourceCulture);
            }
        }

        internal static string Fdt1InteropDtm003
        {
            get
            {
                return ResourceManager.GetString("Fdt1InteropDtm003", resourceCulture);
            }
        }

        internal static string Fdt2InteropCommunication001
        {
            get
            {
                return ResourceManager.GetString("Fdt2InteropCommunication001", resourceCulture);
            }
        }

        internal static string Fdt2InteropCommunication002
        {
            get
            {
                return ResourceManager.GetString("Fdt2InteropCommunication002", resourceCulture);
            }
        }

        internal static string Fdt2InteropCommunication003
        {
            get
            {
                return ResourceManager.GetString("Fdt2InteropCommunication003", resourceCulture);
            }
        }
    }
}
