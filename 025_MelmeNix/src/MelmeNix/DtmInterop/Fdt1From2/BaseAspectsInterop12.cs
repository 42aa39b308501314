using MelmeNix.Runtime;

namespace MelmeNix.DtmInterop.Fdt1From2
{
    /// <summary>
    /// Base of the FDT1-from-2 interop's components: the shared aspects of <see cref="BaseAspectsCore"/>, logged under
    /// the interop's module name.
    /// </summary>
    internal abstract class BaseAspectsInterop12 : BaseAspectsCore
    {
        protected BaseAspectsInterop12(IBaseAspects baseAspects)
            : base(baseAspects)
        {
        }

        protected override string LogSource
        {
            get { return InternalModuleInfo.ModuleName; }
        }
    }
}
