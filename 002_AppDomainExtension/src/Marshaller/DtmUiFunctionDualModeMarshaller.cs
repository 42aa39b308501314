using Fdt.Dtm.Ui;

namespace AppDomainExtension
{
    /// <summary>
    /// Offers a UI function that is both non-modal and modal: the non-modal marshaller with the
    /// modal interface, which adds no members of its own.
    /// </summary>
    internal class DtmUiFunctionDualModeMarshaller : DtmUiFunctionNonModalMarshaller, IDtmUiFunctionModalRemoteable
    {
        internal DtmUiFunctionDualModeMarshaller(IDtmUiFunctionNonModal realObject)
            : base(realObject)
        {
        }
    }
}
