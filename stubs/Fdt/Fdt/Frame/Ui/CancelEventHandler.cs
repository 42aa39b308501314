// Stand-in for the FDT 2 common components: called when the user cancels a progress window.
using System;

namespace Fdt.Frame.Ui
{
    public delegate bool CancelEventHandler();
}
