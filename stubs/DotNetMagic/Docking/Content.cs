// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
using System.Drawing;
using System.Windows.Forms;

namespace Crownwood.DotNetMagic.Docking
{
    /// <summary>
    /// A control managed by a <see cref="DockingManager"/>: shown docked at an edge, auto-hidden
    /// or floating, or hidden. Keeps its place and sizes while hidden, so showing it again puts
    /// it back where it was.
    /// </summary>
    public class Content
    {
        private readonly DockingManager m_Manager;
        private Control m_Control;
        private string m_Title = "";
        private string m_FullTitle = "";
        private string m_UniqueName = "";
        private Icon m_Icon;

        /// <summary>Window that shows the content; Nothing while hidden.</summary>
        internal WindowContent Window;

        /// <summary>Where the content is (or was last) shown.</summary>
        internal State State = State.DockLeft;

        /// <summary>Edge the content was last docked at, to go back to from floating.</summary>
        internal State DockedState = State.DockLeft;

        /// <summary>Whether the content is (or was last) auto-hidden.</summary>
        internal bool AutoHidden;

        internal Content(DockingManager manager, Control control)
        {
            m_Manager = manager;
            m_Control = control;
            DisplaySize = new Size(150, 150);
            FloatingSize = new Size(150, 150);
            AutoHideSize = new Size(150, 150);
            DisplayLocation = new Point(100, 100);
        }

        /// <summary>Control shown by the content; setting another one shows that one instead (the previous one is not disposed).</summary>
        public Control Control
        {
            get { return m_Control; }
            set
            {
                m_Control = value;
                m_Manager.OnContentChanged(this, true);
            }
        }

        public string Title
        {
            get { return m_Title; }
            set
            {
                m_Title = value ?? "";
                m_Manager.OnContentChanged(this, false);
            }
        }

        public string FullTitle
        {
            get { return m_FullTitle; }
            set
            {
                m_FullTitle = value ?? "";
                m_Manager.OnContentChanged(this, false);
            }
        }

        /// <summary>Name that identifies the content in saved layouts.</summary>
        public string UniqueName
        {
            get { return m_UniqueName; }
            set { m_UniqueName = value ?? ""; }
        }

        public Icon Icon
        {
            get { return m_Icon; }
            set
            {
                m_Icon = value;
                m_Manager.OnContentChanged(this, false);
            }
        }

        /// <summary>Size of the content when docked: the width counts at the left and right edges, the height at the top and bottom.</summary>
        public Size DisplaySize { get; set; }

        /// <summary>Size of the floating window.</summary>
        public Size FloatingSize { get; set; }

        /// <summary>Size of the window that slides out of the auto-hide strip.</summary>
        public Size AutoHideSize { get; set; }

        /// <summary>Screen position of the floating window.</summary>
        public Point DisplayLocation { get; set; }

        /// <summary>True when the content is (or, while hidden, was last) docked at an edge rather than floating.</summary>
        public bool IsDocked
        {
            get { return State != State.Floating; }
        }

        /// <summary>True when the content is (or, while hidden, was last) in an auto-hide strip.</summary>
        public bool IsAutoHidden
        {
            get { return AutoHidden; }
        }

        /// <summary>Window that shows the content; Nothing while hidden.</summary>
        public WindowContent ParentWindowContent
        {
            get { return Window; }
        }

        /// <summary>Brings the content's floating window in front of the others.</summary>
        public void BringToFront()
        {
            m_Manager.BringContentToFront(this);
        }

        /// <summary>Whether the content is shown (docked, floating or in an auto-hide strip).</summary>
        internal bool Visible
        {
            get { return Window != null; }
        }
    }
}
