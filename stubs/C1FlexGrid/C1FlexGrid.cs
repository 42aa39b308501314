// Stands in for C1.Win.C1FlexGrid.C1FlexGrid: an owner-drawn grid that lists its rows (the tree
// column with its cell image), selects a row by mouse or arrow keys and raises RowColChange.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid
{
    public class C1FlexGrid : Control, ISupportInitialize
    {
        private readonly RowCollection m_Rows;
        private readonly GridTree m_Tree = new GridTree();
        private int m_RowSel = -1;

        public C1FlexGrid()
        {
            m_Rows = new RowCollection(this);
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.Selectable | ControlStyles.SupportsTransparentBackColor, true);
        }

        public event EventHandler RowColChange;

        public RowCollection Rows { get { return m_Rows; } }
        public GridTree Tree { get { return m_Tree; } }
        /// <summary>
        /// These settings are only stored, while the real grid drags, scrolls, selects and styles
        /// by them; this stub's painting reads only HighLight and BorderStyle.
        /// </summary>
        public AllowDraggingEnum AllowDragging { get; set; }
        public Util.BaseControls.BorderStyleEnum BorderStyle { get; set; }
        public string ColumnInfo { get; set; }
        public string StyleInfo { get; set; }
        public DropModeEnum DropMode { get; set; }
        public bool ExtendLastCol { get; set; }
        public FocusRectEnum FocusRect { get; set; }
        public HighLightEnum HighLight { get; set; }
        public ScrollBars ScrollBars { get; set; }
        public SelectionModeEnum SelectionMode { get; set; }

        public int RowSel { get { return m_RowSel; } }

        public void BeginInit() { }
        public void EndInit() { }

        /// <summary>
        /// The column is ignored: each row keeps one image, unlike the real grid, which keeps an
        /// image per cell.
        /// </summary>
        public void SetCellImage(int row, int col, Image image)
        {
            m_Rows[row].Image = image;
            Invalidate();
        }

        public HitTestInfo HitTest(int x, int y)
        {
            // Every row is taken as DefaultSize high from the top, with no scrolling or fixed
            // rows, and no column is reported; the real grid measures each row and column.
            int row = y / Math.Max(1, m_Rows.DefaultSize);
            return new HitTestInfo(row >= 0 && row < m_Rows.Count ? row : -1);
        }

        private void Select(int row)
        {
            if (row < 0 || row >= m_Rows.Count || row == m_RowSel) return;
            m_RowSel = row;
            Invalidate();
            if (RowColChange != null) RowColChange(this, EventArgs.Empty);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            Focus();
            Select(HitTest(e.X, e.Y).Row);
            base.OnMouseDown(e);
        }

        protected override bool IsInputKey(Keys keyData)
        {
            return keyData == Keys.Up || keyData == Keys.Down || base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Down) Select(m_RowSel + 1);
            if (e.KeyCode == Keys.Up) Select(m_RowSel - 1);
            base.OnKeyDown(e);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            int h = Math.Max(1, m_Rows.DefaultSize);
            for (int i = 0; i < m_Rows.Count; i++)
            {
                Rectangle r = new Rectangle(0, i * h, Width, h);
                bool sel = i == m_RowSel && (HighLight == HighLightEnum.Always || (HighLight == HighLightEnum.WithFocus && Focused));
                if (sel) e.Graphics.FillRectangle(SystemBrushes.Highlight, r);
                int x = 2;
                Image img = m_Rows[i].Image;
                if (img != null)
                {
                    e.Graphics.DrawImage(img, x, r.Top + (h - img.Height) / 2, img.Width, img.Height);
                    x += img.Width + 2;
                }
                object v = m_Rows[i][m_Tree.Column];
                TextRenderer.DrawText(e.Graphics, v == null ? "" : v.ToString(), Font, new Rectangle(x, r.Top, Width - x, h), sel ? SystemColors.HighlightText : ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
            }
            if (BorderStyle != Util.BaseControls.BorderStyleEnum.None)
                ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid);
        }
    }
}
