using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// Base of the FDT 2 runtime's components: the shared aspects of the object that owns them (IoC container,
    /// settings, user, logging) under the FDT 2 runtime's tracing category.
    /// </summary>
    internal abstract class BaseAspectsFdt2 : BaseAspectsCore
    {
        protected BaseAspectsFdt2(IBaseAspects baseAspects)
            : base(baseAspects)
        {
        }

        protected override string LogSource
        {
            get { return InternalModuleInfo.ModuleName; }
        }
    }
}
