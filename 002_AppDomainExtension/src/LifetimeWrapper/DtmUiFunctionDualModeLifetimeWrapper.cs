using Fdt.ClrExtension;

namespace AppDomainExtension.LifetimeWrapper
{
    /// <summary>
    /// Hands out a UI function in another application domain that is both non-modal and modal.
    /// </summary>
    internal class DtmUiFunctionDualModeLifetimeWrapper : DtmUiFunctionNonModalLifetimeWrapper, IDtmUiFunctionDualMode
    {
        internal DtmUiFunctionDualModeLifetimeWrapper(DtmUiFunctionDualModeProxy proxy)
            : base(proxy)
        {
        }
    }
}
