using MelmeNix.DtmRuntime;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Base of the core's components (catalog, project, DTM list, topology): the shared aspects of
    /// <see cref="BaseAspects"/> under the core's tracing category.
    /// </summary>
    public abstract class BaseAspectsCore : BaseAspects
    {
        internal const string TracingCategory = "fdtCONTAINER component";

        protected BaseAspectsCore()
        {
        }

        protected BaseAspectsCore(IBaseAspects baseAspects)
            : base(baseAspects)
        {
        }

        protected override string LogSource
        {
            get { return TracingCategory; }
        }
    }
}
