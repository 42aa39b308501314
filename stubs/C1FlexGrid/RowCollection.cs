// Stands in for C1.Win.C1FlexGrid.RowCollection: the rows of the grid.
using System.Collections.Generic;

namespace C1.Win.C1FlexGrid
{
    public class RowCollection
    {
        private readonly C1FlexGrid m_Grid;
        private readonly List<Row> m_Rows = new List<Row>();

        internal RowCollection(C1FlexGrid grid) { m_Grid = grid; DefaultSize = 17; }

        public int Count
        {
            get { return m_Rows.Count; }
            set
            {
                while (m_Rows.Count > value) m_Rows.RemoveAt(m_Rows.Count - 1);
                while (m_Rows.Count < value) m_Rows.Add(new Row(m_Grid));
                m_Grid.Invalidate();
            }
        }

        public int DefaultSize { get; set; }
        /// <summary>
        /// Only stored here: the grid neither draws fixed rows as headers nor skips them, unlike
        /// the real grid.
        /// </summary>
        public int Fixed { get; set; }

        public Row this[int index] { get { return m_Rows[index]; } }

        public Row Add()
        {
            Row r = new Row(m_Grid);
            m_Rows.Add(r);
            m_Grid.Invalidate();
            return r;
        }
    }
}
