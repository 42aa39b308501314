/// <summary>
///   A strongly-typed resource class, for looking up localized strings, etc.
/// </summary>
[global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
internal sealed class Messages {
    
    private static global::System.Resources.ResourceManager resourceMan;
    
    private static global::System.Globalization.CultureInfo resourceCulture;
    
    internal Messages() {
    }
    
    /// <summary>
    ///   Returns the cached ResourceManager instance used by this class.
    /// </summary>
    internal static global::System.Resources.ResourceManager GetResourceManager() {
        if (object.ReferenceEquals(resourceMan, null)) {
            global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("RuntimeFrame.DtmInterop.Fdt2From1.Resources", typeof(Messages).Assembly);
            resourceMan = temp;
        }
        return resourceMan;
    }
    
    /// <summary>
    ///   Gets the culture used for all resource lookups using this strongly typed resource class.
    /// </summary>
    internal static global::System.Globalization.CultureInfo GetResourceCulture() {
        return resourceCulture;
    }
    
    /// <summary>
    ///   Overrides the current thread's CurrentUICulture property for all
    ///   resource lookups using this strongly typed resource class.
    /// </summary>
    internal static void SetResourceCulture(global::System.Globalization.CultureInfo culture) {
        resourceCulture = culture;
    }
    
    internal static string GetMessage1() {
        return GetResourceManager().GetString("ERROR_MSG", resourceCulture);
    }
    
    internal static string GetMessage2() {
        return GetResourceManager().GetString("ERROR_MSG_CHUNK_DELETE", resourceCulture);
    }
    
    internal static string GetMessage3() {
        return GetResourceManager().GetString("ERROR_MSG_CHUNK_STATUS", resourceCulture);
    }
    
    internal static string GetMessage4() {
        return GetResourceManager().GetString("ERROR_MSG_DOWNLOAD_DESC", resourceCulture);
    }
    
    internal static string GetMessage5() {
        return GetResourceManager().GetString("ERROR_MSG_DOWNLOAD_NAME", resourceCulture);
    }
    
    internal static string GetMessage6() {
        return GetResourceManager().GetString("ERROR_MSG_OBJECT_IS_DISPOSED", resourceCulture);
    }
}
