// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
using System.Drawing;
using System.Windows.Forms;

namespace Crownwood.DotNetMagic.Internal
{
    /// <summary>Bar between two items of a <see cref="SpacedPanel"/>; dragging it moves the border.</summary>
    internal class ResizeBar : Control
    {
        private readonly SpacedPanel m_Owner;
        private readonly int m_Index;
        private Point m_Start;
        private bool m_Dragging;

        internal ResizeBar(SpacedPanel owner, int index)
        {
            m_Owner = owner;
            m_Index = index;
            BackColor = SystemColors.Control;
            TabStop = false;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (e.Button == MouseButtons.Left)
            {
                m_Dragging = true;
                m_Start = Control.MousePosition;
                Capture = true;
            }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (!m_Dragging)
                return;
            Point now = Control.MousePosition;
            int delta = m_Owner.Horizontal ? now.X - m_Start.X : now.Y - m_Start.Y;
            if (delta != 0)
            {
                m_Start = now;
                m_Owner.MoveBar(m_Index, delta);
            }
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            m_Dragging = false;
            Capture = false;
        }
    }
}
