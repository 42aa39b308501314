// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Text;
using System.Globalization;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using Crownwood.DotNetMagic.Common;
using Crownwood.DotNetMagic.Internal;

namespace Crownwood.DotNetMagic.Controls
{
    /// <summary>
    /// Tab controls (leaves) arranged in sequences side by side or one above the other, with
    /// resize bars between them. Pages can be closed, moved to the previous or next leaf or into
    /// a new leaf, one leaf can be made prominent, and the arrangement is saved to and loaded
    /// from XML.
    /// </summary>
    public class TabbedGroups : Panel, ISupportInitialize
    {
        private const string CROOT = "TabbedGroups";
        private const string CSEQUENCE = "Sequence";
        private const string CLEAF = "Leaf";
        private const string CPAGE = "Page";
        private const string CGLOBALDATA = "CustomGlobalData";
        private const string CPAGEDATA = "CustomPageData";

        private readonly TabGroupSequence m_Root;
        private TabGroupLeaf m_ActiveLeaf;
        private TabGroupLeaf m_ProminentLeaf;
        private int m_NextUnique;
        private bool m_Initializing;
        private bool m_Loading;
        private bool m_AtLeastOneLeaf;
        private Color m_ResizeBarColor = SystemColors.Control;

        public event PageCloseRequestHandler PageCloseRequest;
        public event PageLoadingHandler PageLoading;
        public event PageSavingHandler PageSaving;
        public event GlobalSavingHandler GlobalSaving;
        public event GlobalLoadingHandler GlobalLoading;
        public event TabControlHandler TabControlCreated;
        public event TabControlHandler TabControlRemoved;
        public event PageChangeHandler PageChanged;

        public TabbedGroups()
        {
            CloseMenuText = "&Close";
            ProminentMenuText = "Pro&minent";
            RebalanceMenuText = "&Rebalance";
            MovePreviousMenuText = "Move to &Previous";
            MoveNextMenuText = "Move to &Next";
            NewVerticalMenuText = "New &Vertical Group";
            NewHorizontalMenuText = "New &Horizontal Group";
            HotkeyPrefix = HotkeyPrefix.Show;

            m_Root = new TabGroupSequence(this, true);
            m_Root.Panel.Dock = DockStyle.Fill;
            m_Root.Panel.BackColor = m_ResizeBarColor;
            Controls.Add(m_Root.Panel);
        }

        #region Properties

        /// <summary>Keeps at least one (possibly empty) leaf in the group.</summary>
        public bool AtLeastOneLeaf
        {
            get { return m_AtLeastOneLeaf; }
            set
            {
                m_AtLeastOneLeaf = value;
                EnsureLeaf();
            }
        }

        public HotkeyPrefix HotkeyPrefix { get; set; }

        /// <summary>Leaf that takes all space but a small strip of the others; Nothing for none.</summary>
        public TabGroupLeaf ProminentLeaf
        {
            get { return m_ProminentLeaf; }
            set
            {
                m_ProminentLeaf = value;
                RelayoutAll(m_Root);
            }
        }

        /// <summary>Colour of the bars between leaves.</summary>
        public Color ResizeBarColor
        {
            get { return m_ResizeBarColor; }
            set
            {
                m_ResizeBarColor = value;
                m_Root.Panel.BackColor = value;
            }
        }

        /// <summary>Whether the pages' controls belong to a saved layout; they are never written, so a loaded page comes without control.</summary>
        public bool SaveControls { get; set; }

        public VisualStyle Style { get; set; }

        public string CloseMenuText { get; set; }
        public string ProminentMenuText { get; set; }
        public string RebalanceMenuText { get; set; }
        public string MovePreviousMenuText { get; set; }
        public string MoveNextMenuText { get; set; }
        public string NewVerticalMenuText { get; set; }
        public string NewHorizontalMenuText { get; set; }

        public TabGroupSequence RootSequence
        {
            get { return m_Root; }
        }

        /// <summary>Leaf that last had the focus or was made active.</summary>
        public TabGroupLeaf ActiveLeaf
        {
            get { return m_ActiveLeaf; }
            set
            {
                if (ReferenceEquals(m_ActiveLeaf, value))
                    return;
                m_ActiveLeaf = value;
                TabPage page = ActiveTabPage;
                if (page != null && PageChanged != null)
                    PageChanged(this, page);
            }
        }

        /// <summary>Selected page of the active leaf.</summary>
        public TabPage ActiveTabPage
        {
            get { return m_ActiveLeaf == null ? null : m_ActiveLeaf.TabControl.SelectedTab; }
        }

        #endregion

        #region Leaves

        public TabGroupLeaf FirstLeaf()
        {
            List<TabGroupLeaf> leaves = Leaves();
            return leaves.Count > 0 ? leaves[0] : null;
        }

        /// <summary>Leaf after the given one, Nothing after the last. A leaf taken out meanwhile continues with the leaf that followed it.</summary>
        public TabGroupLeaf NextLeaf(TabGroupLeaf leaf)
        {
            if (leaf == null)
                return FirstLeaf();
            while (leaf != null && !IsInTree(leaf))
                leaf = leaf.Successor;
            if (leaf == null)
                return null;
            List<TabGroupLeaf> leaves = Leaves();
            int index = leaves.IndexOf(leaf);
            return index + 1 < leaves.Count ? leaves[index + 1] : null;
        }

        public TabGroupLeaf LeafForPage(TabPage page)
        {
            if (page == null)
                return null;
            foreach (TabGroupLeaf leaf in Leaves())
            {
                if (leaf.TabPages.Contains(page))
                    return leaf;
            }
            return null;
        }

        public void ResetProminentLeaf()
        {
            ProminentLeaf = null;
        }

        /// <summary>Gives every leaf and sequence the same share of its sequence.</summary>
        public void Rebalance()
        {
            m_Root.Rebalance();
        }

        internal List<TabGroupLeaf> Leaves()
        {
            List<TabGroupLeaf> leaves = new List<TabGroupLeaf>();
            m_Root.CollectLeaves(leaves);
            return leaves;
        }

        private bool IsInTree(TabGroupLeaf leaf)
        {
            return Leaves().Contains(leaf);
        }

        internal TabGroupLeaf CreateLeaf()
        {
            TabGroupLeaf leaf = new TabGroupLeaf(++m_NextUnique);
            TabControl tc = leaf.TabControl;
            tc.SelectionChanged += delegate(object sender, EventArgs e) { OnLeafSelectionChanged(leaf); };
            tc.Enter += delegate(object sender, EventArgs e) { ActiveLeaf = leaf; };
            tc.PagesChanged += delegate(object sender, EventArgs e) { Compact(leaf); };
            tc.CloseRequested += ClosePage;
            tc.HeaderMenuRequested += delegate(TabPage page, Point screen) { ShowLeafMenu(leaf, page, screen); };
            if (TabControlCreated != null)
                TabControlCreated(this, tc);
            return leaf;
        }

        private void OnLeafSelectionChanged(TabGroupLeaf leaf)
        {
            if (m_ActiveLeaf == null || !IsInTree(m_ActiveLeaf))
                m_ActiveLeaf = leaf;
            if (ReferenceEquals(leaf, m_ActiveLeaf) && leaf.TabControl.SelectedTab != null && PageChanged != null)
                PageChanged(this, leaf.TabControl.SelectedTab);
        }

        private void EnsureLeaf()
        {
            if (m_AtLeastOneLeaf && !m_Initializing && FirstLeaf() == null)
                m_Root.AddNewLeaf();
        }

        /// <summary>Takes an empty leaf out of the tree (the last one stays while AtLeastOneLeaf).</summary>
        private void Compact(TabGroupLeaf leaf)
        {
            if (m_Loading || leaf.TabPages.Count > 0 || leaf.ParentSequence == null)
                return;
            List<TabGroupLeaf> leaves = Leaves();
            if (m_AtLeastOneLeaf && leaves.Count <= 1)
                return;
            RemoveLeaf(leaf);
        }

        private void RemoveLeaf(TabGroupLeaf leaf)
        {
            leaf.Successor = NextLeaf(leaf);
            TabGroupSequence parent = leaf.ParentSequence;
            parent.RemoveChild(leaf);
            Collapse(parent);
            if (ReferenceEquals(m_ProminentLeaf, leaf))
                m_ProminentLeaf = null;
            if (ReferenceEquals(m_ActiveLeaf, leaf))
                m_ActiveLeaf = FirstLeaf();
            if (TabControlRemoved != null)
                TabControlRemoved(this, leaf.TabControl);
        }

        /// <summary>Drops sequences left with one or no child, keeping the tree flat.</summary>
        private void Collapse(TabGroupSequence sequence)
        {
            TabGroupSequence parent = sequence.ParentSequence;
            if (parent != null)
            {
                if (sequence.Children.Count == 0)
                {
                    parent.RemoveChild(sequence);
                    Collapse(parent);
                }
                else if (sequence.Children.Count == 1)
                {
                    ITabGroupNode only = sequence.Children[0];
                    double weight = parent.WeightOf(sequence);
                    sequence.RemoveChild(only);
                    parent.ReplaceChild(sequence, only);
                    parent.SetWeight(only, weight);
                }
            }
            else if (sequence.Children.Count == 1 && sequence.Children[0] is TabGroupSequence)
            {
                TabGroupSequence only = (TabGroupSequence)sequence.Children[0];
                sequence.RemoveChild(only);
                sequence.Horizontal = only.Horizontal;
                foreach (ITabGroupNode child in new List<ITabGroupNode>(only.Children))
                {
                    double weight = only.WeightOf(child);
                    only.RemoveChild(child);
                    sequence.InsertChild(sequence.Children.Count, child, weight);
                }
            }
        }

        private void RelayoutAll(TabGroupSequence sequence)
        {
            sequence.Panel.PerformLayout();
            foreach (ITabGroupNode child in sequence.Children)
            {
                TabGroupSequence inner = child as TabGroupSequence;
                if (inner != null)
                    RelayoutAll(inner);
            }
        }

        #endregion

        #region Page commands

        /// <summary>Asks PageCloseRequest whether the page may close and removes it unless cancelled.</summary>
        private void ClosePage(TabPage page)
        {
            TGCloseRequestEventArgs e = new TGCloseRequestEventArgs(page);
            if (PageCloseRequest != null)
                PageCloseRequest(this, e);
            if (e.Cancel)
                return;
            TabGroupLeaf leaf = LeafForPage(page);
            if (leaf != null)
                leaf.TabPages.Remove(page);
        }

        private void MovePage(TabPage page, TabGroupLeaf target)
        {
            TabGroupLeaf source = LeafForPage(page);
            if (source == null || target == null || ReferenceEquals(source, target))
                return;
            source.TabPages.Remove(page);
            target.TabPages.Add(page);
            page.Selected = true;
            ActiveLeaf = target;
        }

        /// <summary>Moves the page into a new leaf beside its leaf: to the right (vertical) or below.</summary>
        private void NewLeafWithPage(TabGroupLeaf leaf, TabPage page, bool vertical)
        {
            TabGroupSequence parent = leaf.ParentSequence;
            if (parent == null)
                return;
            TabGroupLeaf newLeaf = CreateLeaf();
            if (parent.Horizontal == vertical)
            {
                double weight = parent.WeightOf(leaf) / 2;
                parent.SetWeight(leaf, weight);
                parent.InsertChild(parent.IndexOf(leaf) + 1, newLeaf, weight);
            }
            else
            {
                TabGroupSequence sequence = new TabGroupSequence(this, vertical);
                double weight = parent.WeightOf(leaf);
                parent.ReplaceChild(leaf, sequence);
                parent.SetWeight(sequence, weight);
                sequence.InsertChild(0, leaf, 50);
                sequence.InsertChild(1, newLeaf, 50);
            }
            MovePage(page, newLeaf);
        }

        private void ShowLeafMenu(TabGroupLeaf leaf, TabPage page, Point screen)
        {
            List<TabGroupLeaf> leaves = Leaves();
            int index = leaves.IndexOf(leaf);
            ContextMenuStrip menu = new ContextMenuStrip();
            menu.Items.Add(CloseMenuText, null, delegate { ClosePage(page); });
            menu.Items.Add(new ToolStripSeparator());
            ToolStripMenuItem prominent = new ToolStripMenuItem(ProminentMenuText, null, delegate
            {
                ProminentLeaf = ReferenceEquals(m_ProminentLeaf, leaf) ? null : leaf;
            });
            prominent.Checked = ReferenceEquals(m_ProminentLeaf, leaf);
            prominent.Enabled = leaves.Count > 1;
            menu.Items.Add(prominent);
            menu.Items.Add(RebalanceMenuText, null, delegate { Rebalance(); }).Enabled = leaves.Count > 1;
            menu.Items.Add(new ToolStripSeparator());
            menu.Items.Add(MovePreviousMenuText, null, delegate { MovePage(page, leaves[index - 1]); }).Enabled = index > 0;
            menu.Items.Add(MoveNextMenuText, null, delegate { MovePage(page, leaves[index + 1]); }).Enabled = index + 1 < leaves.Count;
            menu.Items.Add(NewVerticalMenuText, null, delegate { NewLeafWithPage(leaf, page, true); }).Enabled = leaf.TabPages.Count > 1;
            menu.Items.Add(NewHorizontalMenuText, null, delegate { NewLeafWithPage(leaf, page, false); }).Enabled = leaf.TabPages.Count > 1;
            menu.Closed += delegate { BeginInvokeIfPossible(menu.Dispose); };
            menu.Show(screen);
        }

        private void BeginInvokeIfPossible(MethodInvoker action)
        {
            if (IsHandleCreated)
                BeginInvoke(action);
        }

        #endregion

        #region Save and load

        /// <summary>Writes the arrangement, the pages' titles and the handlers' custom data as one element.</summary>
        public void SaveConfigToXml(XmlTextWriter xmlOut)
        {
            List<TabGroupLeaf> leaves = Leaves();
            xmlOut.WriteStartElement(CROOT);
            xmlOut.WriteAttributeString("FormatVersion", "1");
            xmlOut.WriteAttributeString("ActiveLeaf", leaves.IndexOf(m_ActiveLeaf).ToString(CultureInfo.InvariantCulture));
            xmlOut.WriteAttributeString("ProminentLeaf", leaves.IndexOf(m_ProminentLeaf).ToString(CultureInfo.InvariantCulture));
            xmlOut.WriteStartElement(CGLOBALDATA);
            if (GlobalSaving != null)
                GlobalSaving(this, xmlOut);
            xmlOut.WriteEndElement();
            WriteSequence(xmlOut, m_Root, 100);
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

        private void WriteSequence(XmlTextWriter xmlOut, TabGroupSequence sequence, double space)
        {
            xmlOut.WriteStartElement(CSEQUENCE);
            xmlOut.WriteAttributeString("Horizontal", sequence.Horizontal ? "True" : "False");
            xmlOut.WriteAttributeString("Space", space.ToString("R", CultureInfo.InvariantCulture));
            foreach (ITabGroupNode child in sequence.Children)
            {
                double weight = sequence.WeightOf(child);
                TabGroupLeaf leaf = child as TabGroupLeaf;
                if (leaf == null)
                {
                    WriteSequence(xmlOut, (TabGroupSequence)child, weight);
                    continue;
                }
                xmlOut.WriteStartElement(CLEAF);
                xmlOut.WriteAttributeString("Space", weight.ToString("R", CultureInfo.InvariantCulture));
                xmlOut.WriteAttributeString("SelectedIndex", leaf.TabControl.SelectedIndex.ToString(CultureInfo.InvariantCulture));
                foreach (TabPage page in leaf.TabPages)
                {
                    xmlOut.WriteStartElement(CPAGE);
                    xmlOut.WriteAttributeString("Title", page.Title);
                    xmlOut.WriteAttributeString("ToolTip", page.ToolTip);
                    xmlOut.WriteStartElement(CPAGEDATA);
                    if (PageSaving != null)
                        PageSaving(this, new TGPageSavingEventArgs(page, xmlOut));
                    xmlOut.WriteEndElement();
                    xmlOut.WriteEndElement();
                }
                xmlOut.WriteEndElement();
            }
            xmlOut.WriteEndElement();
        }

        /// <summary>
        /// Replaces all leaves and pages by the arrangement saved by SaveConfigToXml; the reader
        /// stands on (or before) that element and is left behind it.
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
            XmlElement sequenceElement = root[CSEQUENCE];
            if (sequenceElement == null)
                throw new XmlException("The layout holds no " + CSEQUENCE + " element.");

            SuspendLayout();
            m_Loading = true;
            try
            {
                foreach (TabGroupLeaf leaf in Leaves())
                {
                    leaf.TabPages.Clear();
                    leaf.Successor = null;
                    leaf.ParentSequence.RemoveChild(leaf);
                    if (TabControlRemoved != null)
                        TabControlRemoved(this, leaf.TabControl);
                }
                foreach (ITabGroupNode child in new List<ITabGroupNode>(m_Root.Children))
                    m_Root.RemoveChild(child);
                m_ActiveLeaf = null;
                m_ProminentLeaf = null;

                XmlElement global = root[CGLOBALDATA];
                if (global != null && GlobalLoading != null)
                    GlobalLoading(this, ReaderOn(global));

                m_Root.Horizontal = ReadBool(sequenceElement, "Horizontal", true);
                LoadSequence(m_Root, sequenceElement);
                EnsureLeaf();

                List<TabGroupLeaf> leaves = Leaves();
                int active = ReadInt(root, "ActiveLeaf", -1);
                int prominent = ReadInt(root, "ProminentLeaf", -1);
                m_ProminentLeaf = prominent >= 0 && prominent < leaves.Count ? leaves[prominent] : null;
                ActiveLeaf = active >= 0 && active < leaves.Count ? leaves[active] : FirstLeaf();
            }
            finally
            {
                m_Loading = false;
                ResumeLayout(true);
            }
            RelayoutAll(m_Root);
        }

        private void LoadSequence(TabGroupSequence sequence, XmlElement element)
        {
            foreach (XmlNode node in element.ChildNodes)
            {
                XmlElement child = node as XmlElement;
                if (child == null)
                    continue;
                double space = ReadDouble(child, "Space", 0);
                if (child.Name == CSEQUENCE)
                {
                    TabGroupSequence inner = new TabGroupSequence(this, ReadBool(child, "Horizontal", true));
                    sequence.InsertChild(sequence.Children.Count, inner, space);
                    LoadSequence(inner, child);
                }
                else if (child.Name == CLEAF)
                {
                    TabGroupLeaf leaf = CreateLeaf();
                    sequence.InsertChild(sequence.Children.Count, leaf, space);
                    foreach (XmlNode pageNode in child.ChildNodes)
                    {
                        XmlElement pageElement = pageNode as XmlElement;
                        if (pageElement == null || pageElement.Name != CPAGE)
                            continue;
                        TabPage page = new TabPage();
                        page.Title = pageElement.GetAttribute("Title");
                        page.ToolTip = pageElement.GetAttribute("ToolTip");
                        leaf.TabPages.Add(page);
                        XmlElement data = pageElement[CPAGEDATA];
                        if (data != null && PageLoading != null)
                            PageLoading(this, new TGPageLoadingEventArgs(page, ReaderOn(data)));
                    }
                    int selected = ReadInt(child, "SelectedIndex", -1);
                    if (selected >= 0 && selected < leaf.TabPages.Count)
                        leaf.TabControl.SelectedIndex = selected;
                }
            }
        }

        /// <summary>Reader of its own that stands on the given element.</summary>
        private static XmlTextReader ReaderOn(XmlElement element)
        {
            XmlTextReader reader = new XmlTextReader(new StringReader(element.OuterXml));
            reader.WhitespaceHandling = WhitespaceHandling.None;
            reader.MoveToContent();
            return reader;
        }

        private static bool ReadBool(XmlElement element, string name, bool fallback)
        {
            string value = element.GetAttribute(name);
            return value.Length == 0 ? fallback : string.Equals(value, "True", StringComparison.OrdinalIgnoreCase);
        }

        private static int ReadInt(XmlElement element, string name, int fallback)
        {
            int value;
            return int.TryParse(element.GetAttribute(name), NumberStyles.Integer, CultureInfo.InvariantCulture, out value) ? value : fallback;
        }

        private static double ReadDouble(XmlElement element, string name, double fallback)
        {
            double value;
            return double.TryParse(element.GetAttribute(name), NumberStyles.Float, CultureInfo.InvariantCulture, out value) ? value : fallback;
        }

        #endregion

        #region ISupportInitialize

        public void BeginInit()
        {
            m_Initializing = true;
        }

        public void EndInit()
        {
            m_Initializing = false;
            EnsureLeaf();
        }

        #endregion
    }
}
