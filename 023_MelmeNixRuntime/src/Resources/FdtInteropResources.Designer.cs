namespace MelmeNix.Runtime.Resources
{
    using System;

    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [System.Diagnostics.DebuggerNonUserCodeAttribute()]
    internal class FdtInteropResources
    {
        private static System.Resources.ResourceManager resourceMan;
        private static System.Globalization.CultureInfo resourceCulture;
        
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal FdtInteropResources()
        {
        }
        
        /// <summary>
        ///   Returns the cached ResourceManager instance used by this class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::MelmeNix.Runtime.Resources.NameResourceManager("MelmeNix.Runtime.Resources.FdtInteropResources", typeof(FdtInteropResources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Overrides the current thread's CurrentUICulture property for all
        ///   resource lookups using this strongly typed resource class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to FDT container {0} can not create instance of DTM {1} because DTM is neither an ActiveX nor .Net component..
        /// </summary>
        internal static string Fdt1InteropDtm001 {
            get {
                return ResourceManager.GetString("Fdt1InteropDtm001", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to DTM {0} had got an exception at method {1}. Exception: {2} [{3}].
        /// </summary>
        internal static string Fdt1InteropDtm002 {
            get {
                return ResourceManager.GetString("Fdt1InteropDtm002", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to DTM {0} couldn&apos;t be cleanly uninitialized by InteractionManager [{1}]..
        /// </summary>
        internal static string Fdt1InteropDtm003 {
            get {
                return ResourceManager.GetString("Fdt1InteropDtm003", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to FDT container {0} can not create instance of Communication DTM {1} because DTM is neither an ActiveX nor .Net component..
        /// </summary>
        internal static string Fdt2InteropCommunication001 {
            get {
                return ResourceManager.GetString("Fdt2InteropCommunication001", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Communication DTM {0} had got an exception at method {1}. Exception: {2} [{3}].
        /// </summary>
        internal static string Fdt2InteropCommunication002 {
            get {
                return ResourceManager.GetString("Fdt2InteropCommunication002", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Communication DTM {0} couldn&apos;t be cleanly uninitialized by InteractionManager [{1}]..
        /// </summary>
        internal static string Fdt2InteropCommunication003 {
            get {
                return ResourceManager.GetString("Fdt2InteropCommunication003", resourceCulture);
            }
        }
    }
}
