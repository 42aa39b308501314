// Stands in for C1.Win.C1FlexGrid.HitTestInfo: the row under a point (-1 for none).
namespace C1.Win.C1FlexGrid
{
    public struct HitTestInfo
    {
        private readonly int m_Row;
        internal HitTestInfo(int row) { m_Row = row; }
        public int Row { get { return m_Row; } }
    }
}
