using System.Reflection;
using System.Resources;
using System.Runtime.InteropServices;

[assembly: AssemblyConfigurationAttribute("")]
[assembly: AssemblyCopyrightAttribute("Copyright 2015 - 2020 Example Vendor")]
[assembly: AssemblyDefaultAliasAttribute("RuntimeFrame.DtmRuntime.Fdt1,1.0.0.1290")]
[assembly: AssemblyDelaySignAttribute(true)]
[assembly: AssemblyDescriptionAttribute("")]
[assembly: AssemblyFileVersionAttribute("1.0.0.1290")]
[assembly: System.CLSCompliantAttribute(true)]
[assembly: ComVisible(false)]
[assembly: System.Resources.NeutralResourcesLanguage("en", System.Resources.UltimateResourceFallbackLocation.MainAssembly)]
[assembly: AssemblyCompanyAttribute("")]
[assembly: AssemblyCultureAttribute("")]
[assembly: AssemblyKeyNameAttribute("")]
[assembly: AssemblyInformationalVersionAttribute("")]
[assembly: AssemblyProductAttribute("FDTContainer")]
[assembly: AssemblyTitleAttribute("RuntimeFrame.DtmRuntime.Fdt1")]
[assembly: AssemblyTrademarkAttribute("")]

[assembly: AssemblyVersionAttribute("4.1.25358.1")]
