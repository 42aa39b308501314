// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IDtmImportExport.
using System.Runtime.InteropServices;

namespace Ralronex.Fdt100
{
    public interface IDtmImportExport
    {
        bool Export(System.Runtime.InteropServices.UCOMIStream stream);
        bool Import(System.Runtime.InteropServices.UCOMIStream stream);
    }
}
