using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// Base of the FDT 3 runtime's components: the shared aspects of <see cref="BaseAspectsCore"/>, logged under the
    /// FDT 3 runtime's module name.
    /// </summary>
    public abstract class BaseAspectsFdt3 : BaseAspectsCore
    {
        protected BaseAspectsFdt3(IBaseAspects baseAspects)
            : base(baseAspects)
        {
        }

        protected override string LogSource
        {
            get { return InternalModuleInfo.ModuleName; }
        }
    }
}
