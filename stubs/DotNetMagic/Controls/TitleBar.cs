// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Crownwood.DotNetMagic.Common;

namespace Crownwood.DotNetMagic.Controls
{
    /// <summary>
    /// Bar with a text and an arrow button; clicking the button raises ButtonClick. The
    /// background runs from BackColor to GradientActiveColor.
    /// </summary>
    public class TitleBar : Control
    {
        private const int ButtonSize = 16;

        private ArrowButton m_ArrowButton = ArrowButton.Left;
        private Color m_GradientActiveColor = SystemColors.ActiveCaption;
        private Color m_MouseOverColor = Color.Empty;
        private StringAlignment m_TextAlignment = StringAlignment.Near;
        private bool m_ButtonHot;

        /// <summary>Raised when the arrow button is clicked.</summary>
        public event EventHandler ButtonClick;

        public TitleBar()
        {
            SetStyle(ControlStyles.OptimizedDoubleBuffer | ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint | ControlStyles.ResizeRedraw, true);
        }

        public ArrowButton ArrowButton
        {
            get { return m_ArrowButton; }
            set { m_ArrowButton = value; Invalidate(); }
        }

        public LayoutDirection Direction { get; set; }

        public GradientColoring GradientColoring { get; set; }

        public Color GradientActiveColor
        {
            get { return m_GradientActiveColor; }
            set { m_GradientActiveColor = value; Invalidate(); }
        }

        /// <summary>Back colour of the button under the mouse (Empty: a light system colour).</summary>
        public Color MouseOverColor
        {
            get { return m_MouseOverColor; }
            set { m_MouseOverColor = value; Invalidate(); }
        }

        public StringAlignment TextAlignment
        {
            get { return m_TextAlignment; }
            set { m_TextAlignment = value; Invalidate(); }
        }

        /// <summary>
        /// This stub only stores the style and always paints the same gradient, arrow and text;
        /// DotNetMagic's title bar draws itself in the chosen visual style.
        /// </summary>
        public VisualStyle Style { get; set; }

        public bool ApplyMediaPlayerClearType { get; set; }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            Invalidate();
        }

        /// <summary>Button at the right end, vertically centred when the bar is wider than high, else at the top.</summary>
        private Rectangle ButtonRect
        {
            get
            {
                int size = Math.Min(ButtonSize, Math.Min(Width, Height));
                int y = Width >= Height ? (Height - size) / 2 : 2;
                return new Rectangle(Math.Max(0, Width - size - 2), y, size, size);
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Rectangle all = ClientRectangle;
            if (all.Width <= 0 || all.Height <= 0)
                return;
            using (LinearGradientBrush back = new LinearGradientBrush(all, BackColor, m_GradientActiveColor,
                Width >= Height ? LinearGradientMode.Horizontal : LinearGradientMode.Vertical))
                e.Graphics.FillRectangle(back, all);

            Rectangle button = ButtonRect;
            if (m_ButtonHot)
            {
                using (SolidBrush hot = new SolidBrush(m_MouseOverColor.IsEmpty ? SystemColors.ControlLight : m_MouseOverColor))
                    e.Graphics.FillRectangle(hot, button);
            }
            int cx = button.Left + button.Width / 2;
            int cy = button.Top + button.Height / 2;
            Point[] arrow = m_ArrowButton == ArrowButton.Left
                ? new[] { new Point(cx + 2, cy - 4), new Point(cx + 2, cy + 4), new Point(cx - 2, cy) }
                : new[] { new Point(cx - 2, cy - 4), new Point(cx - 2, cy + 4), new Point(cx + 2, cy) };
            using (SolidBrush fore = new SolidBrush(ForeColor))
            {
                e.Graphics.FillPolygon(fore, arrow);
                Rectangle text = Width >= Height
                    ? new Rectangle(2, 0, Math.Max(0, button.Left - 4), Height)
                    : new Rectangle(0, button.Bottom + 2, Width, Math.Max(0, Height - button.Bottom - 2));
                using (StringFormat format = new StringFormat())
                {
                    format.Alignment = m_TextAlignment;
                    format.LineAlignment = StringAlignment.Center;
                    format.Trimming = StringTrimming.EllipsisCharacter;
                    format.FormatFlags = StringFormatFlags.NoWrap;
                    e.Graphics.DrawString(Text, Font, fore, text, format);
                }
            }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            bool hot = ButtonRect.Contains(e.Location);
            if (hot != m_ButtonHot)
            {
                m_ButtonHot = hot;
                Invalidate();
            }
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
            if (m_ButtonHot)
            {
                m_ButtonHot = false;
                Invalidate();
            }
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (e.Button == MouseButtons.Left && ButtonRect.Contains(e.Location) && ButtonClick != null)
                ButtonClick(this, EventArgs.Empty);
        }
    }
}
