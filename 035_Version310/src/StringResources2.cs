[System.CodeDom.Compiler.GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"), System.Diagnostics.DebuggerNonUserCode]
internal sealed class StringResources2
{
    private static System.Resources.ResourceManager resourceManager;

    private static System.Globalization.CultureInfo culture;

    internal StringResources2()
    {
    }

    internal static System.Resources.ResourceManager GetResourceManager()
    {
        if (resourceManager is null)
            resourceManager = new global::MelmeNix.Runtime.Resources.NameResourceManager(StringResources.GetString(732794527), typeof(StringResources2).Assembly);

        return resourceManager;
    }

    internal static System.Globalization.CultureInfo GetCulture()
    {
        return culture;
    }

    internal static void SetCulture(System.Globalization.CultureInfo value)
    {
        culture = value;
    }

    internal static string GetResourceString1()
    {
        return GetResourceManager().GetString(StringResources.GetString(732791152), culture);
    }

    internal static string GetResourceString2()
    {
        return GetResourceManager().GetString(StringResources.GetString(732791040), culture);
    }

    internal static string GetResourceString3()
    {
        return GetResourceManager().GetString(StringResources.GetString(732791077), culture);
    }

    internal static string GetResourceString4()
    {
        return GetResourceManager().GetString(StringResources.GetString(732791268), culture);
    }

    internal static string GetResourceString5()
    {
        return GetResourceManager().GetString(StringResources.GetString(732791223), culture);
    }

    internal static string GetResourceString6()
    {
        return GetResourceManager().GetString(StringResources.GetString(732790848), culture);
    }

    internal static string GetResourceString7()
    {
        return GetResourceManager().GetString(StringResources.GetString(732790891), culture);
    }
}
