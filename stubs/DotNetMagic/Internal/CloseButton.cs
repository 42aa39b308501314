// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Crownwood.DotNetMagic.Internal
{
    /// <summary>Small flat button that draws a cross or a pin.</summary>
    internal class CloseButton : Control
    {
        private bool m_Hot;

        /// <summary>Draw a pin instead of a cross; Pinned draws it upright.</summary>
        internal bool IsPin;
        internal bool Pinned;

        internal CloseButton()
        {
            Size = new Size(16, 16);
            TabStop = false;
            SetStyle(ControlStyles.OptimizedDoubleBuffer | ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint, true);
            Cursor = Cursors.Hand;
        }

        protected override void OnMouseEnter(System.EventArgs e)
        {
            base.OnMouseEnter(e);
            m_Hot = true;
            Invalidate();
        }

        protected override void OnMouseLeave(System.EventArgs e)
        {
            base.OnMouseLeave(e);
            m_Hot = false;
            Invalidate();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Rectangle r = new Rectangle(0, 0, Width - 1, Height - 1);
            if (m_Hot)
            {
                e.Graphics.FillRectangle(SystemBrushes.ControlLight, r);
                e.Graphics.DrawRectangle(SystemPens.ControlDark, r);
            }
            Color color = ForeColor;
            using (Pen pen = new Pen(color, 1.6f))
            {
                e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;
                if (!IsPin)
                {
                    e.Graphics.DrawLine(pen, 4, 4, Width - 5, Height - 5);
                    e.Graphics.DrawLine(pen, Width - 5, 4, 4, Height - 5);
                }
                else if (Pinned)
                {
                    int cx = Width / 2;
                    e.Graphics.DrawRectangle(pen, cx - 2, 3, 4, 6);
                    e.Graphics.DrawLine(pen, cx - 4, 9, cx + 4, 9);
                    e.Graphics.DrawLine(pen, cx, 9, cx, Height - 3);
                }
                else
                {
                    int cy = Height / 2;
                    e.Graphics.DrawRectangle(pen, 6, cy - 2, 6, 4);
                    e.Graphics.DrawLine(pen, 6, cy - 4, 6, cy + 4);
                    e.Graphics.DrawLine(pen, 3, cy, 6, cy);
                }
            }
        }
    }
}
