// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
using System;
using System.Drawing;
using System.Windows.Forms;
using Crownwood.DotNetMagic.Docking;

namespace Crownwood.DotNetMagic.Internal
{
    /// <summary>Tab in an auto-hide strip that stands for one auto-hidden window; clicking it slides the window out.</summary>
    internal class AutoHideTab : Control
    {
        internal readonly WindowContent Window;
        private readonly bool m_Vertical;

        internal AutoHideTab(WindowContent window, bool vertical)
        {
            Window = window;
            m_Vertical = vertical;
            SetStyle(ControlStyles.Selectable, false);
            SetStyle(ControlStyles.OptimizedDoubleBuffer | ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint | ControlStyles.ResizeRedraw, true);
            TabStop = false;
            UpdateSize();
        }

        internal void UpdateSize()
        {
            Content content = Window.CurrentContent;
            int length = TextRenderer.MeasureText(content.Title.Length > 0 ? content.Title : " ", Font).Width + 10;
            if (content.Icon != null)
                length += 20;
            if (m_Vertical)
                Size = new Size(22, length);
            else
                Size = new Size(length, 22);
            Invalidate();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Content content = Window.CurrentContent;
            Rectangle r = new Rectangle(0, 0, Width - 1, Height - 1);
            e.Graphics.FillRectangle(SystemBrushes.Control, r);
            e.Graphics.DrawRectangle(SystemPens.ControlDark, r);
            int offset = 4;
            if (content.Icon != null)
            {
                e.Graphics.DrawIcon(content.Icon, m_Vertical ? new Rectangle(3, offset, 16, 16) : new Rectangle(offset, 3, 16, 16));
                offset += 20;
            }
            using (SolidBrush brush = new SolidBrush(ForeColor))
            using (StringFormat format = new StringFormat())
            {
                format.LineAlignment = StringAlignment.Center;
                if (m_Vertical)
                    format.FormatFlags = StringFormatFlags.DirectionVertical;
                RectangleF text = m_Vertical
                    ? new RectangleF(0, offset, Width, Math.Max(0, Height - offset))
                    : new RectangleF(offset, 0, Math.Max(0, Width - offset), Height);
                e.Graphics.DrawString(content.Title, Font, brush, text, format);
            }
        }
    }
}
