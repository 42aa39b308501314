// Stand-in for the FDT 2 common components: whether the DTM's data differs from the stored data.

namespace Fdt.Dtm.DataAccess
{
    public enum ModificationInDtm
    {
        NotModified,
        Modified,
        EvaluationDone
    }
}
