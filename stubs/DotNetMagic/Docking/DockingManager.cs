// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using Crownwood.DotNetMagic.Common;
using Crownwood.DotNetMagic.Internal;

namespace Crownwood.DotNetMagic.Docking
{
    /// <summary>
    /// Shows contents docked at the edges of a container (between its InnerControl and
    /// OuterControl, with a splitter each), in auto-hide strips or in floating windows; hides and
    /// shows them again at their last place, and saves and loads the layout as XML.
    /// </summary>
    public class DockingManager
    {
        private const string CROOT = "DockingConfig";
        private const string CCUSTOM = "CustomData";
        private const string CCONTENTS = "Contents";
        private const string CCONTENT = "Content";
        private const string CZONES = "Zones";
        private const string CZONE = "Zone";
        private const string CWINDOW = "Window";
        private const string CAUTOHIDE = "AutoHide";

        private readonly ContainerControl m_Container;
        private readonly ContentCollection m_Contents;
        private readonly List<Zone> m_Zones = new List<Zone>();
        private readonly Dictionary<State, AutoHideStrip> m_Strips = new Dictionary<State, AutoHideStrip>();
        private WindowContent m_SlideOut;

        public event ContentHidingHandler ContentHiding;
        public event ContentHandler ContentHidden;
        public event ContentHandler ContentAutoHideOpening;
        public event ContextMenuHandler ContextMenu;
        public event SaveCustomConfigHandler SaveCustomConfig;
        public event LoadCustomConfigHandler LoadCustomConfig;

        /// <summary>
        /// This stub ignores the visual style argument and draws every window the same way;
        /// DotNetMagic's docking manager draws its windows in the style it is given.
        /// </summary>
        public DockingManager(ContainerControl container, VisualStyle vs)
        {
            if (container == null)
                throw new ArgumentNullException("container");
            m_Container = container;
            m_Contents = new ContentCollection(this);
            m_Container.Layout += delegate { FitZones(); };
        }

        /// <summary>Control that docked zones stay outside of (usually the one that fills the container).</summary>
        public Control InnerControl { get; set; }

        /// <summary>Control that docked zones stay inside of.</summary>
        public Control OuterControl { get; set; }

        public ContentCollection Contents
        {
            get { return m_Contents; }
        }

        #region Showing and hiding

        /// <summary>Shows the content in a new zone docked at the given edge, or in a new floating window.</summary>
        public void AddContentWithState(Content c, State state)
        {
            if (c == null)
                return;
            Detach(c);
            SetPlace(c, state);
            Zone zone = CreateZone(state, c);
            Place(c, zone, 0);
        }

        /// <summary>Shows the content in a new window of the zone, at the given position.</summary>
        public void AddContentToZone(Content c, Zone z, int index)
        {
            if (c == null || z == null || z.IsDisposed)
                return;
            if (c.Window != null && ReferenceEquals(c.Window.ParentZone, z))
            {
                WindowContent window = c.Window;
                z.RemoveWindow(window);
                z.InsertWindow(Math.Min(index, z.Windows.Count), window, 0);
                return;
            }
            Detach(c);
            SetPlace(c, z.State);
            Place(c, z, index);
        }

        /// <summary>Moves a docked content into the auto-hide strip of its edge, or back out of it.</summary>
        public void ToggleContentAutoHide(Content c)
        {
            if (c == null || !c.Visible || c.State == State.Floating)
                return;
            if (c.AutoHidden)
            {
                Detach(c);
                c.AutoHidden = false;
                Zone zone = FindZone(c.State);
                if (zone != null)
                    AddContentToZone(c, zone, zone.Windows.Count);
                else
                    AddContentWithState(c, c.State);
            }
            else
            {
                Detach(c);
                PlaceAutoHidden(c);
            }
        }

        /// <summary>Shows a hidden content again where it was last: in a zone of its edge, its auto-hide strip or a floating window.</summary>
        public void ShowContent(Content c)
        {
            if (c == null)
                return;
            if (c.Visible)
            {
                BringContentToFront(c);
                return;
            }
            if (c.State == State.Floating)
            {
                AddContentWithState(c, State.Floating);
            }
            else if (c.AutoHidden)
            {
                PlaceAutoHidden(c);
            }
            else
            {
                Zone zone = FindZone(c.State);
                if (zone != null)
                    AddContentToZone(c, zone, zone.Windows.Count);
                else
                    AddContentWithState(c, c.State);
            }
        }

        /// <summary>Hides the content (it keeps its place for ShowContent) and raises ContentHidden.</summary>
        public void HideContent(Content c)
        {
            if (c == null || !c.Visible)
                return;
            Detach(c);
            if (ContentHidden != null)
                ContentHidden(c, EventArgs.Empty);
        }

        /// <summary>Slides an auto-hidden content out of its strip.</summary>
        public void BringAutoHideIntoView(Content c)
        {
            if (c == null || !c.Visible || !c.AutoHidden)
                return;
            SlideOut(c.Window);
        }

        /// <summary>Slides a shown auto-hide window back into its strip.</summary>
        public void RemoveShowingAutoHideWindows()
        {
            WindowContent window = m_SlideOut;
            if (window == null)
                return;
            m_SlideOut = null;
            window.Leave -= SlideOut_Leave;
            window.CurrentContent.AutoHideSize = window.Size;
            m_Container.Controls.Remove(window);
        }

        internal void BringContentToFront(Content c)
        {
            if (c == null || c.Window == null)
                return;
            Zone zone = c.Window.ParentZone;
            if (zone != null && zone.Form != null)
                zone.Form.BringToFront();
        }

        /// <summary>The user asks to hide the content: ContentHiding may cancel.</summary>
        internal void RequestHide(Content c)
        {
            CancelEventArgs cea = new CancelEventArgs();
            if (ContentHiding != null)
                ContentHiding(c, cea);
            if (!cea.Cancel)
                HideContent(c);
        }

        internal void RequestHideZone(Zone zone)
        {
            foreach (WindowContent window in zone.Windows)
                RequestHide(window.CurrentContent);
        }

        /// <summary>Floats a docked content or docks a floating one at its last edge.</summary>
        internal void ToggleFloating(Content c)
        {
            if (c == null || !c.Visible)
                return;
            if (c.State == State.Floating)
            {
                State target = c.DockedState;
                Detach(c);
                Zone zone = FindZone(target);
                if (zone != null)
                    AddContentToZone(c, zone, zone.Windows.Count);
                else
                    AddContentWithState(c, target);
            }
            else
            {
                AddContentWithState(c, State.Floating);
            }
        }

        internal void ToggleSlideOut(WindowContent window)
        {
            if (ReferenceEquals(m_SlideOut, window))
                RemoveShowingAutoHideWindows();
            else
                SlideOut(window);
        }

        internal void ShowContentMenu(WindowContent window, Point screen)
        {
            Content c = window.CurrentContent;
            ContentCollection cc = new ContentCollection(this);
            cc.AddExisting(c);
            ContextMenuStrip cms = new ContextMenuStrip();
            cms.Items.Add("&Hide", null, delegate { RequestHide(c); });
            cms.Items.Add(c.State == State.Floating ? "&Dock" : "&Float", null, delegate { ToggleFloating(c); });
            if (c.State != State.Floating)
                cms.Items.Add(c.AutoHidden ? "&Pin" : "&Auto Hide", null, delegate { ToggleContentAutoHide(c); });
            CancelEventArgs cea = new CancelEventArgs();
            if (ContextMenu != null)
                ContextMenu(cc, cms, cea);
            if (cea.Cancel)
            {
                cms.Dispose();
                return;
            }
            cms.Closed += delegate
            {
                if (m_Container.IsHandleCreated)
                    m_Container.BeginInvoke(new MethodInvoker(cms.Dispose));
            };
            cms.Show(screen);
        }

        internal void OnContentChanged(Content c, bool controlChanged)
        {
            WindowContent window = c.Window;
            if (window == null)
                return;
            if (controlChanged)
                window.HostControl();
            window.UpdateCaption();
            AutoHideStrip strip = StripOf(window);
            if (strip != null)
                strip.RefreshTab(window);
            Zone zone = window.ParentZone;
            if (zone != null && zone.Form != null)
                UpdateFloatingForm(zone);
        }

        /// <summary>Keeps the sizes and the floating position of the zone's contents up to date.</summary>
        internal void RecordZoneSize(Zone zone)
        {
            foreach (WindowContent window in zone.Windows)
            {
                Content c = window.CurrentContent;
                if (zone.Form != null)
                {
                    if (zone.Form.WindowState == FormWindowState.Normal && zone.Form.Visible)
                    {
                        c.DisplayLocation = zone.Form.Location;
                        c.FloatingSize = zone.Form.Size;
                    }
                }
                else if (zone.Width > 0 && zone.Height > 0)
                {
                    c.DisplaySize = zone.Size;
                }
            }
        }

        private static void SetPlace(Content c, State state)
        {
            c.State = state;
            if (state != State.Floating)
                c.DockedState = state;
            c.AutoHidden = false;
        }

        private void Place(Content c, Zone zone, int index)
        {
            WindowContent window = new WindowContent(this, c);
            c.Window = window;
            window.HostControl();
            window.UpdateCaption();
            zone.InsertWindow(index, window, 0);
            if (zone.Form != null)
            {
                UpdateFloatingForm(zone);
                if (!zone.Form.Visible)
                    zone.Form.Show();
            }
        }

        private void PlaceAutoHidden(Content c)
        {
            c.AutoHidden = true;
            WindowContent window = new WindowContent(this, c);
            c.Window = window;
            window.HostControl();
            window.UpdateCaption();
            Strip(c.State).AddTab(window);
        }

        /// <summary>Takes the content out of where it is shown, without events; an emptied zone goes away.</summary>
        private void Detach(Content c)
        {
            WindowContent window = c.Window;
            if (window == null)
                return;
            if (ReferenceEquals(window, m_SlideOut))
                RemoveShowingAutoHideWindows();
            AutoHideStrip strip = StripOf(window);
            if (strip != null)
            {
                strip.RemoveTab(window);
            }
            else if (window.ParentZone != null)
            {
                Zone zone = window.ParentZone;
                RecordZoneSize(zone);
                zone.RemoveWindow(window);
                if (zone.Windows.Count == 0)
                    RemoveZone(zone);
                else if (zone.Form != null)
                    UpdateFloatingForm(zone);
            }
            window.ReleaseControl();
            c.Window = null;
            window.Dispose();
        }

        private Zone FindZone(State state)
        {
            foreach (Zone zone in m_Zones)
            {
                if (zone.State == state && zone.Form == null)
                    return zone;
            }
            return null;
        }

        private Zone CreateZone(State state, Content c)
        {
            Zone zone = new Zone(state);
            m_Zones.Add(zone);
            if (state == State.Floating)
            {
                FloatingForm form = new FloatingForm(this, zone);
                zone.Form = form;
                form.Location = c.DisplayLocation;
                form.Size = c.FloatingSize;
                Form owner = m_Container as Form ?? m_Container.FindForm();
                if (owner != null)
                    form.Owner = owner;
                return zone;
            }
            Splitter splitter = new Splitter();
            switch (state)
            {
                case State.DockLeft:
                    zone.Dock = DockStyle.Left;
                    zone.Width = c.DisplaySize.Width;
                    break;
                case State.DockRight:
                    zone.Dock = DockStyle.Right;
                    zone.Width = c.DisplaySize.Width;
                    break;
                case State.DockTop:
                    zone.Dock = DockStyle.Top;
                    zone.Height = c.DisplaySize.Height;
                    break;
                default:
                    zone.Dock = DockStyle.Bottom;
                    zone.Height = c.DisplaySize.Height;
                    break;
            }
            splitter.Dock = zone.Dock;
            if (state == State.DockLeft || state == State.DockRight)
                splitter.Width = 4;
            else
                splitter.Height = 4;
            splitter.SplitterMoved += delegate { RecordZoneSize(zone); };
            zone.Splitter = splitter;

            // Docked controls are laid out from the last child to the first: the zone goes just
            // inside the outer control and the auto-hide strips, outside earlier zones and the
            // inner control, and its splitter just inside it.
            Control.ControlCollection controls = m_Container.Controls;
            int index = InsertIndex(true);
            controls.Add(zone);
            controls.SetChildIndex(zone, Math.Min(index, controls.Count - 1));
            controls.Add(splitter);
            controls.SetChildIndex(splitter, Math.Min(index, controls.Count - 1));
            return zone;
        }

        /// <summary>
        /// Keeps the docked zones within the container before it lays them out: a zone wider (higher)
        /// than the controls docked beside it leave, less the room that its splitter keeps for the
        /// inner control, is made smaller, the newest zone first.
        /// </summary>
        private void FitZones()
        {
            Rectangle area = m_Container.DisplayRectangle;
            m_Container.SuspendLayout();
            for (int i = m_Zones.Count - 1; i >= 0; i--)
            {
                Zone zone = m_Zones[i];
                if (zone.Form != null)
                    continue;
                bool vertical = zone.Dock == DockStyle.Left || zone.Dock == DockStyle.Right;
                int free = (vertical ? area.Width : area.Height) - zone.Splitter.MinExtra;
                foreach (Control control in m_Container.Controls)
                {
                    if (control == zone || !control.Visible)
                        continue;
                    if (vertical && (control.Dock == DockStyle.Left || control.Dock == DockStyle.Right))
                        free -= control.Width;
                    else if (!vertical && (control.Dock == DockStyle.Top || control.Dock == DockStyle.Bottom))
                        free -= control.Height;
                }
                free = Math.Max(zone.Splitter.MinSize, free);
                if (vertical && zone.Width > free)
                    zone.Width = free;
                else if (!vertical && zone.Height > free)
                    zone.Height = free;
            }
            m_Container.ResumeLayout(false);
        }

        private int InsertIndex(bool insideStrips)
        {
            Control.ControlCollection controls = m_Container.Controls;
            int index;
            if (OuterControl != null && controls.Contains(OuterControl))
                index = controls.GetChildIndex(OuterControl);
            else if (InnerControl != null && controls.Contains(InnerControl))
                index = controls.GetChildIndex(InnerControl) + 1;
            else
                index = controls.Count;
            if (insideStrips)
            {
                foreach (AutoHideStrip strip in m_Strips.Values)
                {
                    if (controls.Contains(strip))
                        index = Math.Min(index, controls.GetChildIndex(strip));
                }
            }
            return index;
        }

        private void RemoveZone(Zone zone)
        {
            m_Zones.Remove(zone);
            if (zone.Form != null)
            {
                zone.Form.CloseForm();
            }
            else
            {
                m_Container.Controls.Remove(zone);
                if (zone.Splitter != null)
                {
                    m_Container.Controls.Remove(zone.Splitter);
                    zone.Splitter.Dispose();
                }
            }
            zone.Dispose();
        }

        private void UpdateFloatingForm(Zone zone)
        {
            if (zone.Windows.Count == 0)
                return;
            Content c = ((WindowContent)zone.Windows[0]).CurrentContent;
            zone.Form.Text = c.Title;
            if (c.Icon != null)
                zone.Form.Icon = c.Icon;
        }

        private AutoHideStrip Strip(State edge)
        {
            AutoHideStrip strip;
            if (!m_Strips.TryGetValue(edge, out strip))
            {
                strip = new AutoHideStrip(this, edge);
                int index = InsertIndex(false);
                m_Container.Controls.Add(strip);
                m_Container.Controls.SetChildIndex(strip, Math.Min(index, m_Container.Controls.Count - 1));
                m_Strips[edge] = strip;
            }
            return strip;
        }

        private AutoHideStrip StripOf(WindowContent window)
        {
            foreach (AutoHideStrip strip in m_Strips.Values)
            {
                if (strip.Contains(window))
                    return strip;
            }
            return null;
        }

        private void SlideOut(WindowContent window)
        {
            if (window == null || ReferenceEquals(m_SlideOut, window))
                return;
            AutoHideStrip strip = StripOf(window);
            if (strip == null)
                return;
            RemoveShowingAutoHideWindows();
            Content c = window.CurrentContent;
            Size size = c.AutoHideSize;
            Rectangle s = strip.Bounds;
            Rectangle r;
            switch (strip.Edge)
            {
                case State.DockLeft:
                    r = new Rectangle(s.Right, s.Top, size.Width, s.Height);
                    break;
                case State.DockRight:
                    r = new Rectangle(s.Left - size.Width, s.Top, size.Width, s.Height);
                    break;
                case State.DockTop:
                    r = new Rectangle(s.Left, s.Bottom, s.Width, size.Height);
                    break;
                default:
                    r = new Rectangle(s.Left, s.Top - size.Height, s.Width, size.Height);
                    break;
            }
            window.Dock = DockStyle.None;
            window.Bounds = r;
            m_Container.Controls.Add(window);
            window.BringToFront();
            m_SlideOut = window;
            window.Leave += SlideOut_Leave;
            if (ContentAutoHideOpening != null)
                ContentAutoHideOpening(c, EventArgs.Empty);
        }

        private void SlideOut_Leave(object sender, EventArgs e)
        {
            WindowContent window = (WindowContent)sender;
            if (!m_Container.IsHandleCreated)
                return;
            m_Container.BeginInvoke(new MethodInvoker(delegate
            {
                if (ReferenceEquals(m_SlideOut, window) && !window.ContainsFocus)
                    RemoveShowingAutoHideWindows();
            }));
        }

        #endregion

        #region Save and load

        /// <summary>Writes the place and sizes of every content, the zones and the handlers' custom data as one element.</summary>
        public void SaveConfigToXml(XmlTextWriter xmlOut)
        {
            RemoveShowingAutoHideWindows();
            foreach (Zone zone in m_Zones)
                RecordZoneSize(zone);

            xmlOut.WriteStartElement(CROOT);
            xmlOut.WriteAttributeString("FormatVersion", "1");

            xmlOut.WriteStartElement(CCUSTOM);
            if (SaveCustomConfig != null)
                SaveCustomConfig(xmlOut);
            xmlOut.WriteEndElement();

            xmlOut.WriteStartElement(CCONTENTS);
            foreach (Content c in m_Contents)
            {
                xmlOut.WriteStartElement(CCONTENT);
                xmlOut.WriteAttributeString("Name", c.UniqueName);
                xmlOut.WriteAttributeString("Visible", c.Visible ? "True" : "False");
                xmlOut.WriteAttributeString("State", c.State.ToString());
                xmlOut.WriteAttributeString("DockedState", c.DockedState.ToString());
                xmlOut.WriteAttributeString("AutoHidden", c.AutoHidden ? "True" : "False");
                xmlOut.WriteAttributeString("DisplaySize", WriteSize(c.DisplaySize));
                xmlOut.WriteAttributeString("FloatingSize", WriteSize(c.FloatingSize));
                xmlOut.WriteAttributeString("AutoHideSize", WriteSize(c.AutoHideSize));
                xmlOut.WriteAttributeString("DisplayLocation", WritePoint(c.DisplayLocation));
                xmlOut.WriteEndElement();
            }
            xmlOut.WriteEndElement();

            // Docked zones from the innermost to the outermost, so that loading them in this
            // order nests them the same way; floating zones after them.
            List<Zone> zones = new List<Zone>(m_Zones);
            zones.Sort(delegate(Zone a, Zone b) { return ZoneOrder(a).CompareTo(ZoneOrder(b)); });
            xmlOut.WriteStartElement(CZONES);
            foreach (Zone zone in zones)
            {
                xmlOut.WriteStartElement(CZONE);
                xmlOut.WriteAttributeString("State", zone.State.ToString());
                if (zone.Form != null)
                {
                    xmlOut.WriteAttributeString("Size", WriteSize(zone.Form.Size));
                    xmlOut.WriteAttributeString("Location", WritePoint(zone.Form.Location));
                }
                else
                {
                    xmlOut.WriteAttributeString("Size", WriteSize(zone.Size));
                }
                foreach (WindowContent window in zone.Windows)
                {
                    xmlOut.WriteStartElement(CWINDOW);
                    xmlOut.WriteAttributeString("Content", window.CurrentContent.UniqueName);
                    xmlOut.WriteAttributeString("Space", zone.WeightOf(window).ToString("R", CultureInfo.InvariantCulture));
                    xmlOut.WriteEndElement();
                }
                xmlOut.WriteEndElement();
            }
            xmlOut.WriteEndElement();

            xmlOut.WriteStartElement(CAUTOHIDE);
            foreach (AutoHideStrip strip in m_Strips.Values)
            {
                foreach (WindowContent window in strip.Windows)
                {
                    xmlOut.WriteStartElement(CWINDOW);
                    xmlOut.WriteAttributeString("Content", window.CurrentContent.UniqueName);
                    xmlOut.WriteEndElement();
                }
            }
            xmlOut.WriteEndElement();

            xmlOut.WriteEndElement();
        }

        public void SaveConfigToFile(string filename)
        {
            using (XmlTextWriter xmlOut = new XmlTextWriter(filename, Encoding.UTF8))
            {
                xmlOut.Formatting = Formatting.Indented;
                xmlOut.WriteStartDocument();
                SaveConfigToXml(xmlOut);
                xmlOut.WriteEndDocument();
            }
        }

        /// <summary>
        /// Raises LoadCustomConfig with the saved custom data, then puts every content named in
        /// the layout back in its saved place; contents the layout does not name stay as they are.
        /// The reader stands on (or before) the layout element and is left behind it.
        /// </summary>
        public void LoadConfigFromXml(XmlTextReader xmlIn)
        {
            xmlIn.MoveToContent();
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlIn.ReadOuterXml());
            LoadConfig(doc.DocumentElement);
        }

        public void LoadConfigFromFile(string filename)
        {
            using (XmlTextReader xmlIn = new XmlTextReader(filename))
            {
                xmlIn.WhitespaceHandling = WhitespaceHandling.None;
                LoadConfigFromXml(xmlIn);
            }
        }

        private void LoadConfig(XmlElement root)
        {
            if (root == null || root.Name != CROOT)
                throw new XmlException("The layout holds no " + CROOT + " element.");
            RemoveShowingAutoHideWindows();

            XmlElement custom = root[CCUSTOM];
            if (custom != null && LoadCustomConfig != null)
            {
                foreach (XmlNode node in custom.ChildNodes)
                {
                    XmlElement first = node as XmlElement;
                    if (first != null)
                    {
                        LoadCustomConfig(ReaderOn(first));
                        break;
                    }
                }
            }

            // Every content the layout names is taken out first and gets its saved place and sizes.
            List<Content> shown = new List<Content>();
            XmlElement contents = root[CCONTENTS];
            if (contents != null)
            {
                foreach (XmlNode node in contents.ChildNodes)
                {
                    XmlElement element = node as XmlElement;
                    if (element == null || element.Name != CCONTENT)
                        continue;
                    Content c = m_Contents.FindUnique(element.GetAttribute("Name"));
                    if (c == null)
                        continue;
                    Detach(c);
                    c.State = ReadState(element, "State", c.State);
                    c.DockedState = ReadState(element, "DockedState", c.DockedState);
                    c.AutoHidden = element.GetAttribute("AutoHidden") == "True";
                    c.DisplaySize = ReadSize(element, "DisplaySize", c.DisplaySize);
                    c.FloatingSize = ReadSize(element, "FloatingSize", c.FloatingSize);
                    c.AutoHideSize = ReadSize(element, "AutoHideSize", c.AutoHideSize);
                    c.DisplayLocation = ReadPoint(element, "DisplayLocation", c.DisplayLocation);
                    if (element.GetAttribute("Visible") == "True")
                        shown.Add(c);
                }
            }

            XmlElement zones = root[CZONES];
            if (zones != null)
            {
                foreach (XmlNode node in zones.ChildNodes)
                {
                    XmlElement element = node as XmlElement;
                    if (element == null || element.Name != CZONE)
                        continue;
                    State state = ReadState(element, "State", State.DockLeft);
                    Zone zone = null;
                    foreach (XmlNode windowNode in element.ChildNodes)
                    {
                        XmlElement windowElement = windowNode as XmlElement;
                        if (windowElement == null || windowElement.Name != CWINDOW)
                            continue;
                        Content c = m_Contents.FindUnique(windowElement.GetAttribute("Content"));
                        if (c == null || !shown.Contains(c) || c.Visible)
                            continue;
                        if (zone == null)
                        {
                            Size size = ReadSize(element, "Size", state == State.Floating ? c.FloatingSize : c.DisplaySize);
                            if (state == State.Floating)
                            {
                                c.FloatingSize = size;
                                c.DisplayLocation = ReadPoint(element, "Location", c.DisplayLocation);
                            }
                            else
                            {
                                c.DisplaySize = size;
                            }
                            AddContentWithState(c, state);
                            zone = c.Window.ParentZone;
                        }
                        else
                        {
                            AddContentToZone(c, zone, zone.Windows.Count);
                        }
                        double space = ReadDouble(windowElement, "Space", 0);
                        if (space > 0)
                            zone.SetWeight(c.Window, space);
                    }
                }
            }

            XmlElement autoHide = root[CAUTOHIDE];
            if (autoHide != null)
            {
                foreach (XmlNode node in autoHide.ChildNodes)
                {
                    XmlElement element = node as XmlElement;
                    if (element == null || element.Name != CWINDOW)
                        continue;
                    Content c = m_Contents.FindUnique(element.GetAttribute("Content"));
                    if (c == null || !shown.Contains(c) || c.Visible || c.State == State.Floating)
                        continue;
                    PlaceAutoHidden(c);
                }
            }
        }

        private int ZoneOrder(Zone zone)
        {
            if (zone.Form != null)
                return int.MaxValue;
            return m_Container.Controls.Contains(zone) ? m_Container.Controls.GetChildIndex(zone) : int.MaxValue - 1;
        }

        private static XmlTextReader ReaderOn(XmlElement element)
        {
            XmlTextReader reader = new XmlTextReader(new StringReader(element.OuterXml));
            reader.WhitespaceHandling = WhitespaceHandling.None;
            reader.MoveToContent();
            return reader;
        }

        private static string WriteSize(Size size)
        {
            return size.Width.ToString(CultureInfo.InvariantCulture) + "," + size.Height.ToString(CultureInfo.InvariantCulture);
        }

        private static string WritePoint(Point point)
        {
            return point.X.ToString(CultureInfo.InvariantCulture) + "," + point.Y.ToString(CultureInfo.InvariantCulture);
        }

        private static bool ReadPair(XmlElement element, string name, out int a, out int b)
        {
            a = b = 0;
            string[] parts = element.GetAttribute(name).Split(',');
            return parts.Length == 2
                && int.TryParse(parts[0], NumberStyles.Integer, CultureInfo.InvariantCulture, out a)
                && int.TryParse(parts[1], NumberStyles.Integer, CultureInfo.InvariantCulture, out b);
        }

        private static Size ReadSize(XmlElement element, string name, Size fallback)
        {
            int w, h;
            return ReadPair(element, name, out w, out h) ? new Size(w, h) : fallback;
        }

        private static Point ReadPoint(XmlElement element, string name, Point fallback)
        {
            int x, y;
            return ReadPair(element, name, out x, out y) ? new Point(x, y) : fallback;
        }

        private static State ReadState(XmlElement element, string name, State fallback)
        {
            string value = element.GetAttribute(name);
            foreach (State state in Enum.GetValues(typeof(State)))
            {
                if (state.ToString() == value)
                    return state;
            }
            return fallback;
        }

        private static double ReadDouble(XmlElement element, string name, double fallback)
        {
            double value;
            return double.TryParse(element.GetAttribute(name), NumberStyles.Float, CultureInfo.InvariantCulture, out value) ? value : fallback;
        }

        #endregion
    }
}
