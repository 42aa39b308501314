using Fdt.Dtm;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// The FDT 2 runtime's factory of a project.
    /// </summary>
    public interface IDtmRuntimeFactoryProjectScopeFdt2
    {
        ITypeInfoProvider GetTypeInfoProviderFromCatalog(TypeInfo typeInfo);
    }
}
