using Fdt.ClrExtension;

namespace AppDomainExtension
{
    /// <summary>
    /// Stands for a UI function in another application domain that is both non-modal and modal.
    /// </summary>
    internal class DtmUiFunctionDualModeProxy : DtmUiFunctionNonModalProxy, IDtmUiFunctionDualMode
    {
        internal DtmUiFunctionDualModeProxy(IDtmUiFunctionNonModalRemoteable marshaller)
            : base(marshaller)
        {
        }
    }
}
