// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Crownwood.DotNetMagic.Internal
{
    /// <summary>
    /// Panel that lays its items side by side (Horizontal) or one above the other, each taking a
    /// share of the space by its weight, with a resize bar between two items.
    /// </summary>
    internal class SpacedPanel : Panel
    {
        internal const int BarSize = 4;
        private const int MinItemSize = 24;

        private readonly List<Control> m_Items = new List<Control>();
        private readonly List<double> m_Weights = new List<double>();
        private readonly List<ResizeBar> m_Bars = new List<ResizeBar>();
        private bool m_Horizontal = true;

        /// <summary>Item that gets all space but a small strip of each other item, or null.</summary>
        internal Func<Control> ProminentItem;

        internal bool Horizontal
        {
            get { return m_Horizontal; }
            set
            {
                m_Horizontal = value;
                foreach (ResizeBar bar in m_Bars)
                    bar.Cursor = value ? Cursors.VSplit : Cursors.HSplit;
                PerformLayout();
            }
        }

        internal void InsertItem(int index, Control item, double weight)
        {
            if (index < 0 || index > m_Items.Count)
                index = m_Items.Count;
            if (weight <= 0)
                weight = m_Items.Count == 0 ? 100 : TotalWeight() / m_Items.Count;
            m_Items.Insert(index, item);
            m_Weights.Insert(index, weight);
            Controls.Add(item);
            SyncBars();
            PerformLayout();
        }

        internal void RemoveItem(Control item)
        {
            int index = m_Items.IndexOf(item);
            if (index < 0)
                return;
            m_Items.RemoveAt(index);
            m_Weights.RemoveAt(index);
            Controls.Remove(item);
            SyncBars();
            PerformLayout();
        }

        internal void ReplaceItem(Control oldItem, Control newItem)
        {
            int index = m_Items.IndexOf(oldItem);
            if (index < 0)
                return;
            Controls.Remove(oldItem);
            m_Items[index] = newItem;
            Controls.Add(newItem);
            PerformLayout();
        }

        internal double GetWeight(Control item)
        {
            int index = m_Items.IndexOf(item);
            return index < 0 ? 0 : m_Weights[index];
        }

        internal void SetWeight(Control item, double weight)
        {
            int index = m_Items.IndexOf(item);
            if (index >= 0 && weight > 0)
            {
                m_Weights[index] = weight;
                PerformLayout();
            }
        }

        /// <summary>Gives every item the same share.</summary>
        internal void Rebalance()
        {
            for (int i = 0; i < m_Weights.Count; i++)
                m_Weights[i] = 100.0 / m_Weights.Count;
            PerformLayout();
        }

        private double TotalWeight()
        {
            double total = 0;
            foreach (double w in m_Weights)
                total += w;
            return total;
        }

        private void SyncBars()
        {
            int needed = Math.Max(0, m_Items.Count - 1);
            while (m_Bars.Count > needed)
            {
                ResizeBar bar = m_Bars[m_Bars.Count - 1];
                m_Bars.RemoveAt(m_Bars.Count - 1);
                Controls.Remove(bar);
                bar.Dispose();
            }
            while (m_Bars.Count < needed)
            {
                ResizeBar bar = new ResizeBar(this, m_Bars.Count);
                bar.Cursor = m_Horizontal ? Cursors.VSplit : Cursors.HSplit;
                m_Bars.Add(bar);
                Controls.Add(bar);
            }
        }

        private int Length
        {
            get { return m_Horizontal ? ClientSize.Width : ClientSize.Height; }
        }

        /// <summary>Pixel sizes of the items along the layout direction.</summary>
        private int[] ItemSizes()
        {
            int n = m_Items.Count;
            int[] sizes = new int[n];
            if (n == 0)
                return sizes;
            int available = Math.Max(0, Length - BarSize * (n - 1));
            double total = TotalWeight();
            int used = 0;
            for (int i = 0; i < n; i++)
            {
                sizes[i] = i == n - 1 ? available - used : (int)Math.Round(available * m_Weights[i] / total);
                used += sizes[i];
            }
            Control prominent = ProminentItem == null ? null : ProminentItem();
            int p = prominent == null ? -1 : m_Items.IndexOf(prominent);
            if (p >= 0 && n > 1)
            {
                int others = 0;
                for (int i = 0; i < n; i++)
                {
                    if (i != p)
                    {
                        sizes[i] = Math.Min(sizes[i], MinItemSize);
                        others += sizes[i];
                    }
                }
                sizes[p] = Math.Max(0, available - others);
            }
            return sizes;
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            int[] sizes = ItemSizes();
            int pos = 0;
            for (int i = 0; i < m_Items.Count; i++)
            {
                if (m_Horizontal)
                    m_Items[i].SetBounds(pos, 0, sizes[i], ClientSize.Height);
                else
                    m_Items[i].SetBounds(0, pos, ClientSize.Width, sizes[i]);
                pos += sizes[i];
                if (i < m_Bars.Count)
                {
                    if (m_Horizontal)
                        m_Bars[i].SetBounds(pos, 0, BarSize, ClientSize.Height);
                    else
                        m_Bars[i].SetBounds(0, pos, ClientSize.Width, BarSize);
                    pos += BarSize;
                }
            }
        }

        /// <summary>Moves the border between item index and index + 1 by delta pixels.</summary>
        internal void MoveBar(int index, int delta)
        {
            if (index < 0 || index + 1 >= m_Items.Count)
                return;
            int[] sizes = ItemSizes();
            int pair = sizes[index] + sizes[index + 1];
            if (pair <= 0)
                return;
            int first = Math.Max(Math.Min(MinItemSize, pair / 2), Math.Min(sizes[index] + delta, pair - Math.Min(MinItemSize, pair / 2)));
            double pairWeight = m_Weights[index] + m_Weights[index + 1];
            m_Weights[index] = pairWeight * first / pair;
            m_Weights[index + 1] = pairWeight - m_Weights[index];
            PerformLayout();
        }
    }
}
