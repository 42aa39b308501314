/// <summary>
///   A strongly-typed resource class, for looking up localized strings, etc.
/// </summary>
[global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
internal sealed class ResourceMessages {
    
    private static global::System.Resources.ResourceManager resourceMan;
    
    private static global::System.Globalization.CultureInfo resourceCulture;
    
    internal ResourceMessages() {
    }
    
    /// <summary>
    ///   Returns the cached ResourceManager instance used by this class.
    /// </summary>
    internal static global::System.Resources.ResourceManager GetResourceManager() {
        if (object.ReferenceEquals(resourceMan, null)) {
            global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("RuntimeFrame2.DtmInterop.Fdt1Fdt2AdapterTools.Fdt2From1AdapterTools.Resources.Fdt2From1ProgressMessages", typeof(ResourceMessages).Assembly);
            resourceMan = temp;
        }
        return resourceMan;
    }
    
    /// <summary>
    ///   Returns the culture used for all resource lookups using this strongly typed resource class.
    /// </summary>
    internal static global::System.Globalization.CultureInfo GetCulture() {
        return resourceCulture;
    }
    
    /// <summary>
    ///   Overrides the current thread's CurrentUICulture property for all
    ///   resource lookups using this strongly typed resource class.
    /// </summary>
    internal static void SetCulture(global::System.Globalization.CultureInfo value) {
        resourceCulture = value;
    }
    
    internal static string GetLocalizedText001() {
        return GetResourceManager().GetString("LocalizedText001", resourceCulture);
    }
    
    internal static string GetLocalizedText002() {
        return GetResourceManager().GetString("LocalizedText002", resourceCulture);
    }
    
    internal static string GetLocalizedText003() {
        return GetResourceManager().GetString("LocalizedText003", resourceCulture);
    }
    
    internal static string GetLocalizedText004() {
        return GetResourceManager().GetString("LocalizedText004", resourceCulture);
    }
    
    internal static string GetLocalizedText005() {
        return GetResourceManager().GetString("LocalizedText005", resourceCulture);
    }
    
    internal static string GetLocalizedText006() {
        return GetResourceManager().GetString("LocalizedText006", resourceCulture);
    }
    
    internal static string GetLocalizedText007() {
        return GetResourceManager().GetString("LocalizedText007", resourceCulture);
    }
    
    internal static string GetLocalizedText008() {
        return GetResourceManager().GetString("LocalizedText008", resourceCulture);
    }
    
    internal static string GetLocalizedText009() {
        return GetResourceManager().GetString("LocalizedText009", resourceCulture);
    }
    
    internal static string GetLocalizedText010() {
        return GetResourceManager().GetString("LocalizedText010", resourceCulture);
    }
    
    internal static string GetLocalizedText011() {
        return GetResourceManager().GetString("LocalizedText011", resourceCulture);
    }
    
    internal static string GetLocalizedText012() {
        return GetResourceManager().GetString("LocalizedText012", resourceCulture);
    }
    
    internal static string GetLocalizedText013() {
        return GetResourceManager().GetString("LocalizedText013", resourceCulture);
    }
    
    internal static string GetLocalizedText014() {
        return GetResourceManager().GetString("LocalizedText014", resourceCulture);
    }
    
    internal static string GetLocalizedText015() {
        return GetResourceManager().GetString("LocalizedText015", resourceCulture);
    }
    
    internal static string GetLocalizedText016() {
        return GetResourceManager().GetString("LocalizedText016", resourceCulture);
    }
    
    internal static string GetLocalizedText017() {
        return GetResourceManager().GetString("LocalizedText017", resourceCulture);
    }
    
    internal static string GetLocalizedText018() {
        return GetResourceManager().GetString("LocalizedText018", resourceCulture);
    }
    
    internal static string GetLocalizedText019() {
        return GetResourceManager().GetString("LocalizedText019", resourceCulture);
    }
    
    internal static string GetLocalizedText020() {
        return GetResourceManager().GetString("LocalizedText020", resourceCulture);
    }
    
    internal static string GetLocalizedText021() {
        return GetResourceManager().GetString("LocalizedText021", resourceCulture);
    }
    
    internal static string GetLocalizedText022() {
        return GetResourceManager().GetString("LocalizedText022", resourceCulture);
    }
    
    internal static string GetLocalizedText023() {
        return GetResourceManager().GetString("LocalizedText023", resourceCulture);
    }
    
    internal static string GetLocalizedText024() {
        return GetResourceManager().GetString("LocalizedText024", resourceCulture);
    }
    
    internal static string GetLocalizedText025() {
        return GetResourceManager().GetString("LocalizedText025", resourceCulture);
    }
    
    internal static string GetLocalizedText026() {
        return GetResourceManager().GetString("LocalizedText026", resourceCulture);
    }
    
    internal static string GetLocalizedText027() {
        return GetResourceManager().GetString("LocalizedText027", resourceCulture);
    }
    
    internal static string GetLocalizedText028() {
        return GetResourceManager().GetString("LocalizedText028", resourceCulture);
    }
    
    internal static string GetLocalizedText029() {
        return GetResourceManager().GetString("LocalizedText029", resourceCulture);
    }
    
    internal static string GetLocalizedText030() {
        return GetResourceManager().GetString("LocalizedText030", resourceCulture);
    }
    
    internal static string GetLocalizedText031() {
        return GetResourceManager().GetString("LocalizedText031", resourceCulture);
    }
    
    internal static string GetLocalizedText032() {
        return GetResourceManager().GetString("LocalizedText032", resourceCulture);
    }
    
    internal static string GetLocalizedText033() {
        return GetResourceManager().GetString("LocalizedText033", resourceCulture);
    }
    
    internal static string GetLocalizedText034() {
        return GetResourceManager().GetString("LocalizedText034", resourceCulture);
    }
    
    internal static string GetLocalizedText035() {
        return GetResourceManager().GetString("LocalizedText035", resourceCulture);
    }
    
    internal static string GetLocalizedText036() {
        return GetResourceManager().GetString("LocalizedText036", resourceCulture);
    }
    
    internal static string GetLocalizedText037() {
        return GetResourceManager().GetString("LocalizedText037", resourceCulture);
    }
    
    internal static string GetLocalizedText038() {
        return GetResourceManager().GetString("LocalizedText038", resourceCulture);
    }
    
    internal static string GetLocalizedText039() {
        return GetResourceManager().GetString("LocalizedText039", resourceCulture);
    }
    
    internal static string GetLocalizedText040() {
        return GetResourceManager().GetString("LocalizedText040", resourceCulture);
    }
    
    internal static string GetLocalizedText041() {
        return GetResourceManager().GetString("LocalizedText041", resourceCulture);
    }
    
    internal static string GetLocalizedText042() {
        return GetResourceManager().GetString("LocalizedText042", resourceCulture);
    }
    
    internal static string GetLocalizedText043() {
        return GetResourceManager().GetString("LocalizedText043", resourceCulture);
    }
    
    internal static string GetLocalizedText044() {
        return GetResourceManager().GetString("LocalizedText044", resourceCulture);
    }
    
    internal static string GetLocalizedText045() {
        return GetResourceManager().GetString("LocalizedText045", resourceCulture);
    }
    
    internal static string GetLocalizedText046() {
        return GetResourceManager().GetString("LocalizedText046", resourceCulture);
    }
    
    internal static string GetLocalizedText047() {
        return GetResourceManager().GetString("LocalizedText047", resourceCulture);
    }
    
    internal static string GetLocalizedText048() {
        return GetResourceManager().GetString("LocalizedText048", resourceCulture);
    }
    
    internal static string GetLocalizedText049() {
        return GetResourceManager().GetString("LocalizedText049", resourceCulture);
    }
    
    internal static string GetLocalizedText050() {
        return GetResourceManager().GetString("LocalizedText050", resourceCulture);
    }
    
    internal static string GetLocalizedText051() {
        return GetResourceManager().GetString("LocalizedText051", resourceCulture);
    }
    
    internal static string GetLocalizedText052() {
        return GetResourceManager().GetString("LocalizedText052", resourceCulture);
    }
    
    internal static string GetLocalizedText053() {
        return GetResourceManager().GetString("LocalizedText053", resourceCulture);
    }
    
    internal static string GetLocalizedText054() {
        return GetResourceManager().GetString("LocalizedText054", resourceCulture);
    }
    
    internal static string GetLocalizedText055() {
        return GetResourceManager().GetString("LocalizedText055", resourceCulture);
    }
    
    internal static string GetLocalizedText056() {
        return GetResourceManager().GetString("LocalizedText056", resourceCulture);
    }
    
    internal static string GetLocalizedText057() {
        return GetResourceManager().GetString("LocalizedText057", resourceCulture);
    }
    
    internal static string GetLocalizedText058() {
        return GetResourceManager().GetString("LocalizedText058", resourceCulture);
    }
    
    internal static string GetLocalizedText059() {
        return GetResourceManager().GetString("LocalizedText059", resourceCulture);
    }
    
    internal static string GetLocalizedText060() {
        return GetResourceManager().GetString("LocalizedText060", resourceCulture);
    }
    
    internal static string GetLocalizedText061() {
        return GetResourceManager().GetString("LocalizedText061", resourceCulture);
    }
    
    internal static string GetLocalizedText062() {
        return GetResourceManager().GetString("LocalizedText062", resourceCulture);
    }
    
    internal static string GetLocalizedText063() {
        return GetResourceManager().GetString("LocalizedText063", resourceCulture);
    }
    
    internal static string GetLocalizedText064() {
        return GetResourceManager().GetString("LocalizedText064", resourceCulture);
    }
    
    internal static string GetLocalizedText065() {
        return GetResourceManager().GetString("LocalizedText065", resourceCulture);
    }
    
    internal static string GetLocalizedText066() {
        return GetResourceManager().GetString("LocalizedText066", resourceCulture);
    }
    
    internal static string GetLocalizedText067() {
        return GetResourceManager().GetString("LocalizedText067", resourceCulture);
    }
    
    internal static string GetLocalizedText068() {
        return GetResourceManager().GetString("LocalizedText068", resourceCulture);
    }
    
    internal static string GetLocalizedText069() {
        return GetResourceManager().GetString("LocalizedText069", resourceCulture);
    }
    
    internal static string GetLocalizedText070() {
        return GetResourceManager().GetString("LocalizedText070", resourceCulture);
    }
    
    internal static string GetLocalizedText071() {
        return GetResourceManager().GetString("LocalizedText071", resourceCulture);
    }
    
    internal static string GetLocalizedText072() {
        return GetResourceManager().GetString("LocalizedText072", resourceCulture);
    }
    
    internal static string GetLocalizedText073() {
        return GetResourceManager().GetString("LocalizedText073", resourceCulture);
    }
    
    internal static string GetLocalizedText074() {
        return GetResourceManager().GetString("LocalizedText074", resourceCulture);
    }
    
    internal static string GetLocalizedText075() {
        return GetResourceManager().GetString("LocalizedText075", resourceCulture);
    }
    
    internal static string GetLocalizedText076() {
        return GetResourceManager().GetString("LocalizedText076", resourceCulture);
    }
    
    internal static string GetLocalizedText077() {
        return GetResourceManager().GetString("LocalizedText077", resourceCulture);
    }
    
    internal static string GetLocalizedText078() {
        return GetResourceManager().GetString("LocalizedText078", resourceCulture);
    }
    
    internal static string GetLocalizedText079() {
        return GetResourceManager().GetString("LocalizedText079", resourceCulture);
    }
    
    internal static string GetLocalizedText080() {
        return GetResourceManager().GetString("LocalizedText080", resourceCulture);
    }
    
    internal static string GetLocalizedText081() {
        return GetResourceManager().GetString("LocalizedText081", resourceCulture);
    }
    
    internal static string GetLocalizedText082() {
        return GetResourceManager().GetString("LocalizedText082", resourceCulture);
    }
    
    internal static string GetLocalizedText083() {
        return GetResourceManager().GetString("LocalizedText083", resourceCulture);
    }
    
    internal static string GetLocalizedText084() {
        return GetResourceManager().GetString("LocalizedText084", resourceCulture);
    }
    
    internal static string GetLocalizedText085() {
        return GetResourceManager().GetString("LocalizedText085", resourceCulture);
    }
    
    internal static string GetLocalizedText086() {
        return GetResourceManager().GetString("LocalizedText086", resourceCulture);
    }
    
    internal static string GetLocalizedText087() {
        return GetResourceManager().GetString("LocalizedText087", resourceCulture);
    }
    
    internal static string GetLocalizedText088() {
        return GetResourceManager().GetString("LocalizedText088", resourceCulture);
    }
    
    internal static string GetLocalizedText089() {
        return GetResourceManager().GetString("LocalizedText089", resourceCulture);
    }
    
    internal static string GetLocalizedText090() {
        return GetResourceManager().GetString("LocalizedText090", resourceCulture);
    }
    
    internal static string GetLocalizedText091() {
        return GetResourceManager().GetString("LocalizedText091", resourceCulture);
    }
    
    internal static string GetLocalizedText092() {
        return GetResourceManager().GetString("LocalizedText092", resourceCulture);
    }
    
    internal static string GetLocalizedText093() {
        return GetResourceManager().GetString("LocalizedText093", resourceCulture);
    }
    
    internal static string GetLocalizedText094() {
        return GetResourceManager().GetString("LocalizedText094", resourceCulture);
    }
    
    internal static string GetLocalizedText095() {
        return GetResourceManager().GetString("LocalizedText095", resourceCulture);
    }
    
    internal static string GetLocalizedText096() {
        return GetResourceManager().GetString("LocalizedText096", resourceCulture);
    }
    
    internal static string GetLocalizedText097() {
        return GetResourceManager().GetString("LocalizedText097", resourceCulture);
    }
    
    internal static string GetLocalizedText098() {
        return GetResourceManager().GetString("LocalizedText098", resourceCulture);
    }
    
    internal static string GetLocalizedText099() {
        return GetResourceManager().GetString("LocalizedText099", resourceCulture);
    }
    
    internal static string GetLocalizedText100() {
        return GetResourceManager().GetString("LocalizedText100", resourceCulture);
    }
    
    internal static string GetLocalizedText101() {
        return GetResourceManager().GetString("LocalizedText101", resourceCulture);
    }
    
    internal static string GetLocalizedText102() {
        return GetResourceManager().GetString("LocalizedText102", resourceCulture);
    }
    
    internal static string GetLocalizedText103() {
        return GetResourceManager().GetString("LocalizedText103", resourceCulture);
    }
    
    internal static string GetLocalizedText104() {
        return GetResourceManager().GetString("LocalizedText104", resourceCulture);
    }
    
    internal static string GetLocalizedText105() {
        return GetResourceManager().GetString("LocalizedText105", resourceCulture);
    }
    
    internal static string GetLocalizedText106() {
        return GetResourceManager().GetString("LocalizedText106", resourceCulture);
    }
    
    internal static string GetLocalizedText107() {
        return GetResourceManager().GetString("LocalizedText107", resourceCulture);
    }
    
    internal static string GetLocalizedText108() {
        return GetResourceManager().GetString("LocalizedText108", resourceCulture);
    }
    
    internal static string GetLocalizedText109() {
        return GetResourceManager().GetString("LocalizedText109", resourceCulture);
    }
    
    internal static string GetLocalizedText110() {
        return GetResourceManager().GetString("LocalizedText110", resourceCulture);
    }
    
    internal static string GetLocalizedText111() {
        return GetResourceManager().GetString("LocalizedText111", resourceCulture);
    }
    
    internal static string GetLocalizedText112() {
        return GetResourceManager().GetString("LocalizedText112", resourceCulture);
    }
    
    internal static string GetLocalizedText113() {
        return GetResourceManager().GetString("LocalizedText113", resourceCulture);
    }
    
    internal static string GetLocalizedText114() {
        return GetResourceManager().GetString("LocalizedText114", resourceCulture);
    }
    
    internal static string GetLocalizedText115() {
        return GetResourceManager().GetString("LocalizedText115", resourceCulture);
    }
    
    internal static string GetLocalizedText116() {
        return GetResourceManager().GetString("LocalizedText116", resourceCulture);
    }
    
    internal static string GetLocalizedText117() {
        return GetResourceManager().GetString("LocalizedText117", resourceCulture);
    }
    
    internal static string GetLocalizedText118() {
        return GetResourceManager().GetString("LocalizedText118", resourceCulture);
    }
    
    internal static string GetLocalizedText119() {
        return GetResourceManager().GetString("LocalizedText119", resourceCulture);
    }
    
    internal static string GetLocalizedText120() {
        return GetResourceManager().GetString("LocalizedText120", resourceCulture);
    }
}
