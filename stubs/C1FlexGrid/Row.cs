// Stands in for C1.Win.C1FlexGrid.Row: one row of cell values.
using System.Collections.Generic;

namespace C1.Win.C1FlexGrid
{
    public class Row
    {
        private readonly C1FlexGrid m_Grid;
        private readonly List<object> m_Cells = new List<object>();
        internal System.Drawing.Image Image;

        internal Row(C1FlexGrid grid) { m_Grid = grid; }

        public object this[int col]
        {
            get { return col < m_Cells.Count ? m_Cells[col] : null; }
            set
            {
                while (m_Cells.Count <= col) m_Cells.Add(null);
                m_Cells[col] = value;
                m_Grid.Invalidate();
            }
        }
    }
}
