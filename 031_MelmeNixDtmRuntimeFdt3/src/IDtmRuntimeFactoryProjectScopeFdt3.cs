using Fdt.Dtm;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// The FDT 3 runtime's factory of a project.
    /// </summary>
    public interface IDtmRuntimeFactoryProjectScopeFdt3
    {
        ITypeInfoProvider GetTypeInfoProviderFromCatalog(TypeInfo typeInfo);
    }
}
