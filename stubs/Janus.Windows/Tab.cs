// Stand-in for Janus.Windows.UI.Tab: a tab control with its own header strip, so that headers and single tabs can be hidden.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Janus.Windows.UI.Tab
{
    /// <summary>
    /// Builds a tab control from panels: each page is a docked Panel added to the control, and a
    /// separate header strip at the top paints one header for each page whose TabVisible is true
    /// and turns clicks into selection. Selecting a page hides every other page, brings the
    /// selected one to front, repaints the headers and raises SelectedTabChanged; a value that is
    /// already selected or not in TabPages is ignored. Pages link to the control through Owner,
    /// which is set when a page is added through TabPages and cleared when it is removed. A
    /// Selected flag set beforehand is therefore applied when the page is added, and removing or
    /// hiding the selected page moves selection to the first page whose TabVisible is true. Header
    /// height follows ItemSize, font height and page images, ShowTabs hides the strip, and
    /// BeginInit and EndInit do nothing here.
    /// </summary>
    public enum TabVisualStyle { Standard, Office2003, Office2007, VS2005, Office2010 }

    public enum PageBorder { All, None, Top }

    public class TabEventArgs : EventArgs
    {
        public TabEventArgs(UITabPage page)
        {
            Page = page;
        }

        public UITabPage Page { get; private set; }
    }

    public delegate void TabEventHandler(object sender, TabEventArgs e);

    public class UITabPage : Panel
    {
        private bool _selected;
        private bool _tabVisible = true;
        private Image _image;

        public UITabPage()
        {
            Dock = DockStyle.Fill;
        }

        public string Key { get; set; }

        internal UITab Owner { get; set; }

        public Image Image
        {
            get { return _image; }
            set { _image = value; Owner?.LayoutHeaders(); }
        }

        public override string Text
        {
            get { return base.Text; }
            set { base.Text = value; Owner?.LayoutHeaders(); }
        }

        /// <summary>True for the shown page; setting it before the page is added selects it once added.</summary>
        public bool Selected
        {
            get { return Owner == null ? _selected : Owner.SelectedTab == this; }
            set
            {
                _selected = value;
                if (value && Owner != null)
                {
                    Owner.SelectedTab = this;
                }
            }
        }

        /// <summary>False hides the page's header; a hidden selected page gives way to the next visible one.</summary>
        public bool TabVisible
        {
            get { return _tabVisible; }
            set
            {
                _tabVisible = value;
                if (Owner != null)
                {
                    if (!value && Owner.SelectedTab == this)
                    {
                        Owner.SelectedTab = Owner.TabPages.Find(p => p.TabVisible);
                    }
                    Owner.LayoutHeaders();
                }
            }
        }
    }

    public class UITabPageCollection : List<UITabPage>
    {
        private readonly UITab _owner;

        internal UITabPageCollection(UITab owner)
        {
            _owner = owner;
        }

        public new void Add(UITabPage page)
        {
            base.Add(page);
            _owner.PageAdded(page);
        }

        public new void AddRange(IEnumerable<UITabPage> pages)
        {
            foreach (UITabPage page in pages)
            {
                Add(page);
            }
        }

        public new bool Remove(UITabPage page)
        {
            bool removed = base.Remove(page);
            if (removed)
            {
                _owner.PageRemoved(page);
            }
            return removed;
        }
    }

    public class UITab : Panel, ISupportInitialize
    {
        private readonly Panel _headerStrip = new Panel { Dock = DockStyle.Top, Height = 24 };
        private UITabPage _selectedTab;
        private bool _showTabs = true;
        private Size _itemSize = Size.Empty;

        public UITab()
        {
            TabPages = new UITabPageCollection(this);
            _headerStrip.Paint += PaintHeaders;
            _headerStrip.MouseClick += HeaderClicked;
            Controls.Add(_headerStrip);
        }

        public event TabEventHandler SelectedTabChanged;

        public UITabPageCollection TabPages { get; private set; }

        public bool ShowTabs
        {
            get { return _showTabs; }
            set { _showTabs = value; _headerStrip.Visible = value; }
        }

        public UITabPage SelectedTab
        {
            get { return _selectedTab; }
            set
            {
                if (value == _selectedTab || (value != null && !TabPages.Contains(value)))
                {
                    return;
                }
                _selectedTab = value;
                foreach (UITabPage page in TabPages)
                {
                    page.Visible = page == value;
                }
                if (value != null)
                {
                    value.BringToFront();
                }
                _headerStrip.Invalidate();
                SelectedTabChanged?.Invoke(this, new TabEventArgs(value));
            }
        }

        public int SelectedIndex
        {
            get { return _selectedTab == null ? -1 : TabPages.IndexOf(_selectedTab); }
            set { SelectedTab = value >= 0 && value < TabPages.Count ? TabPages[value] : null; }
        }

        public Size ItemSize
        {
            get { return _itemSize; }
            set { _itemSize = value; LayoutHeaders(); }
        }

        public Size ImageSize { get; set; }

        public int FirstTabOffset { get; set; }

        public TabVisualStyle VisualStyle { get; set; }

        public PageBorder PageBorder { get; set; }

        public Janus.Windows.Common.VisualStyleManager VisualStyleManager { get; set; }

        internal void PageAdded(UITabPage page)
        {
            bool wanted = page.Selected;
            page.Owner = this;
            page.Visible = false;
            Controls.Add(page);
            page.BringToFront();
            if ((_selectedTab == null && page.TabVisible) || wanted)
            {
                SelectedTab = page;
            }
            LayoutHeaders();
        }

        internal void PageRemoved(UITabPage page)
        {
            page.Owner = null;
            if (page == _selectedTab)
            {
                _selectedTab = null;
                SelectedTab = TabPages.Find(p => p.TabVisible);
            }
            Controls.Remove(page);
            LayoutHeaders();
        }

        internal void LayoutHeaders()
        {
            int height = Math.Max(_itemSize.Height, Font.Height) + 8;
            foreach (UITabPage page in TabPages)
            {
                if (page.Image != null)
                {
                    height = Math.Max(height, Math.Min(page.Image.Height, Math.Max(ImageSize.Height, 16)) + 8);
                }
            }
            _headerStrip.Height = height;
            _headerStrip.Invalidate();
        }

        private IEnumerable<KeyValuePair<UITabPage, Rectangle>> HeaderBounds(Graphics graphics)
        {
            int x = FirstTabOffset;
            foreach (UITabPage page in TabPages)
            {
                if (!page.TabVisible)
                {
                    continue;
                }
                int width = TextRenderer.MeasureText(graphics, page.Text, Font).Width + 16;
                if (page.Image != null)
                {
                    width += _headerStrip.Height - 6;
                }
                yield return new KeyValuePair<UITabPage, Rectangle>(page, new Rectangle(x, 2, width, _headerStrip.Height - 2));
                x += width + 1;
            }
        }

        private void PaintHeaders(object sender, PaintEventArgs e)
        {
            e.Graphics.Clear(SystemColors.Control);
            foreach (KeyValuePair<UITabPage, Rectangle> header in HeaderBounds(e.Graphics))
            {
                Rectangle bounds = header.Value;
                bool selected = header.Key == _selectedTab;
                using (var brush = new SolidBrush(selected ? SystemColors.Window : SystemColors.ControlLight))
                {
                    e.Graphics.FillRectangle(brush, bounds);
                }
                e.Graphics.DrawRectangle(SystemPens.ControlDark, bounds.X, bounds.Y, bounds.Width - 1, bounds.Height);
                int textX = bounds.X + 8;
                if (header.Key.Image != null)
                {
                    int size = bounds.Height - 6;
                    e.Graphics.DrawImage(header.Key.Image, bounds.X + 4, bounds.Y + 3, size, size);
                    textX += size;
                }
                TextRenderer.DrawText(e.Graphics, header.Key.Text, selected ? new Font(Font, FontStyle.Bold) : Font, new Rectangle(textX, bounds.Y, bounds.Right - textX, bounds.Height), SystemColors.ControlText, TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine | TextFormatFlags.NoPrefix);
            }
        }

        private void HeaderClicked(object sender, MouseEventArgs e)
        {
            using (Graphics graphics = _headerStrip.CreateGraphics())
            {
                foreach (KeyValuePair<UITabPage, Rectangle> header in HeaderBounds(graphics))
                {
                    if (header.Value.Contains(e.Location))
                    {
                        SelectedTab = header.Key;
                        return;
                    }
                }
            }
        }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }
}
