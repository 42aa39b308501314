/*
 * Reuses the non-modal wrapper unchanged and adds the IDtmUiFunctionDualMode interface to it.
 */
using Fdt.ClrExtension;

namespace Fdt.InteractionManagement.Interactors
{
	internal class DtmUiFunctionDualModeInteractor : DtmUiFunctionNonModalInteractor, IDtmUiFunctionDualMode
    { }
}
