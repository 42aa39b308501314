// Stand-in for the FDT 2 common components: which siblings of a DTM to list.

namespace Fdt.Frame
{
    public enum SiblingFilter
    {
        All,
        Predecessors,
        Successors,
        SiblingsInUse,
        SiblingsNotInUse,
        SiblingsAfterCurrentNode
    }
}
