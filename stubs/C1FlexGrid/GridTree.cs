// Stands in for C1.Win.C1FlexGrid.GridTree: the tree settings of the grid.
using System.Drawing;

namespace C1.Win.C1FlexGrid
{
    public class GridTree
    {
        public int Column { get; set; }
        public Color LineColor { get; set; }
        public Image NodeImageCollapsed { get; set; }
        public Image NodeImageExpanded { get; set; }
        public TreeStyleFlags Style { get; set; }
    }
}
