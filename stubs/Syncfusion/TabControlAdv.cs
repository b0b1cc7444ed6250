// Stands in for Syncfusion Windows Forms (Syncfusion.Windows.Forms.Tools: TabControlAdv, TabPageAdv,
// TabPageAdvCollection, SelectedIndexChangingEventArgs, TabRendererWhidbey). Not the vendor's code:
// written from the calls that 002_Ellaza/src makes. A control that draws one row of tabs across its
// top and shows the selected page (a Panel) below it. Pages join through Controls.Add or TabPages and
// leave through Controls.Remove; a page whose TabVisible is False keeps its place and index but shows
// no tab. A click on a tab selects it; SelectedIndexChanging (cancellable) comes before the change and
// SelectedIndexChanged after it.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Syncfusion.Windows.Forms.Tools
{
    // Only named by TabControlAdv.TabStyle; the stand-in draws one plain style.
    public class TabRendererWhidbey
    {
    }

    // Setting Cancel keeps the selected tab.
    public class SelectedIndexChangingEventArgs : CancelEventArgs
    {
    }

    public delegate void SelectedIndexChangingEventHandler(object sender, SelectedIndexChangingEventArgs args);

    public class TabPageAdv : Panel
    {
        private bool _tabVisible = true;
        private string _toolTipText = "";

        public TabPageAdv()
        {
            ImageIndex = -1;
            ImageSize = new Size(16, 16);
        }

        internal TabControlAdv Owner { get; set; }

        public Image Image { get; set; }
        public int ImageIndex { get; set; }
        public Size ImageSize { get; set; }
        public Font TabFont { get; set; }
        /// <summary>
        /// ThemesEnabled is only stored here and the tab is drawn the same either way; in
        /// Syncfusion it turns on drawing with the system's visual styles.
        /// </summary>
        public bool ThemesEnabled { get; set; }

        public string ToolTipText
        {
            get { return _toolTipText; }
            set { _toolTipText = value ?? ""; }
        }

        // False takes the page's tab off the row (the page stays in TabPages); True puts it back.
        public bool TabVisible
        {
            get { return _tabVisible; }
            set
            {
                if (_tabVisible == value) return;
                _tabVisible = value;
                if (Owner != null) Owner.PageTabVisibleChanged(this);
            }
        }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            if (Owner != null) Owner.Invalidate();
        }
    }

    public class TabPageAdvCollection : IEnumerable
    {
        private readonly TabControlAdv _owner;

        internal TabPageAdvCollection(TabControlAdv owner) { _owner = owner; }

        public int Count => _owner.Pages.Count;

        public TabPageAdv this[int index] => _owner.Pages[index];

        public void Add(TabPageAdv page) => _owner.Controls.Add(page);

        public void Insert(int index, TabPageAdv page) => _owner.InsertPage(index, page);

        // Moves the page at fromIndex to toIndex; the same page stays selected.
        public void MoveTabPage(int fromIndex, int toIndex)
        {
            var pages = _owner.Pages;
            var page = pages[fromIndex];
            pages.RemoveAt(fromIndex);
            pages.Insert(toIndex, page);
            _owner.Invalidate();
        }

        // Enumerates a copy, so pages can be removed while the program walks them.
        public IEnumerator GetEnumerator() => _owner.Pages.ToArray().GetEnumerator();
    }

    public class TabControlAdv : Control, ISupportInitialize
    {
        private const int TabGap = 2;
        internal readonly List<TabPageAdv> Pages = new List<TabPageAdv>();
        private readonly TabPageAdvCollection _tabPages;
        private readonly ToolTip _toolTip = new ToolTip();
        private TabPageAdv _selected;
        private TabPageAdv _tipPage;

        public TabControlAdv()
        {
            _tabPages = new TabPageAdvCollection(this);
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw
                | ControlStyles.UserPaint | ControlStyles.Selectable, true);
            ActiveTabColor = SystemColors.Window;
            InactiveTabColor = SystemColors.Control;
            TabPanelBackColor = SystemColors.Control;
            ShowToolTips = true;
        }

        public event SelectedIndexChangingEventHandler SelectedIndexChanging;
        public event EventHandler SelectedIndexChanged;

        public TabPageAdvCollection TabPages => _tabPages;
        public int TabCount => Pages.Count;

        public Color ActiveTabColor { get; set; }
        public Color InactiveTabColor { get; set; }
        public Color TabPanelBackColor { get; set; }
        public Font ActiveTabFont { get; set; }
        public ImageList ImageList { get; set; }
        public bool ShowToolTips { get; set; }
        /// <summary>
        /// UserMoveTabs is only stored here, so tabs cannot be dragged; in Syncfusion, setting it
        /// lets the user drag a tab to a new place in the row.
        /// </summary>
        public bool UserMoveTabs { get; set; }
        public Type TabStyle { get; set; }

        public TabPageAdv SelectedTab
        {
            get { return _selected; }
            set { Select(value, true); }
        }

        public int SelectedIndex
        {
            get { return _selected == null ? -1 : Pages.IndexOf(_selected); }
            set
            {
                if (value < 0 || value >= Pages.Count) throw new ArgumentOutOfRangeException(nameof(value));
                Select(Pages[value], true);
            }
        }

        public void BeginInit() { }

        public void EndInit() { PerformLayout(); }

        private int HeaderHeight => Math.Max(Font.Height, ActiveTabFont?.Height ?? 0) + 10;

        public override Rectangle DisplayRectangle
        {
            get
            {
                int h = HeaderHeight;
                return new Rectangle(1, h, Math.Max(0, Width - 2), Math.Max(0, Height - h - 1));
            }
        }

        internal void InsertPage(int index, TabPageAdv page)
        {
            if (Pages.Contains(page)) Pages.Remove(page);
            Pages.Insert(index, page);
            if (page.Parent == this) AddedPage(page);
            else Controls.Add(page);
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            if (e.Control is TabPageAdv page)
            {
                if (!Pages.Contains(page)) Pages.Add(page);
                AddedPage(page);
            }
        }

        private void AddedPage(TabPageAdv page)
        {
            page.Owner = this;
            page.Bounds = DisplayRectangle;
            // The first page to arrive is shown without raising the selection events.
            if (_selected == null && page.TabVisible) _selected = page;
            page.Visible = page == _selected;
            Invalidate();
        }

        protected override void OnControlRemoved(ControlEventArgs e)
        {
            base.OnControlRemoved(e);
            if (!(e.Control is TabPageAdv page) || !Pages.Contains(page)) return;
            int index = Pages.IndexOf(page);
            Pages.Remove(page);
            page.Owner = null;
            if (page == _selected)
            {
                _selected = null;
                TabPageAdv next = NearestVisible(Math.Min(index, Pages.Count - 1));
                if (next != null) Select(next, false);
            }
            Invalidate();
        }

        internal void PageTabVisibleChanged(TabPageAdv page)
        {
            if (!page.TabVisible && page == _selected)
            {
                TabPageAdv next = NearestVisible(Pages.IndexOf(page));
                if (next != null) Select(next, false);
            }
            else if (page.TabVisible && _selected == null)
            {
                Select(page, false);
            }
            Invalidate();
        }

        // The visible page at index, or else the nearest one after it, or else before it.
        private TabPageAdv NearestVisible(int index)
        {
            for (int i = Math.Max(index, 0); i < Pages.Count; i++)
                if (Pages[i].TabVisible) return Pages[i];
            for (int i = Math.Min(index, Pages.Count) - 1; i >= 0; i--)
                if (Pages[i].TabVisible) return Pages[i];
            return null;
        }

        private void Select(TabPageAdv page, bool cancellable)
        {
            if (page == _selected) return;
            if (page != null && !Pages.Contains(page)) throw new ArgumentException("The page is not on this tab control.");
            var changing = new SelectedIndexChangingEventArgs();
            SelectedIndexChanging?.Invoke(this, changing);
            if (changing.Cancel && cancellable) return;
            TabPageAdv old = _selected;
            _selected = page;
            if (page != null)
            {
                page.Bounds = DisplayRectangle;
                page.Visible = true;
            }
            if (old != null && old != page && Pages.Contains(old)) old.Visible = false;
            Invalidate();
            SelectedIndexChanged?.Invoke(this, EventArgs.Empty);
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            Rectangle area = DisplayRectangle;
            foreach (TabPageAdv page in Pages)
            {
                page.Bounds = area;
                page.Visible = page == _selected;
            }
            base.OnLayout(levent);
        }

        private Font TabFontOf(TabPageAdv page) =>
            page == _selected && ActiveTabFont != null ? ActiveTabFont : page.TabFont ?? Font;

        private Image ImageOf(TabPageAdv page)
        {
            if (page.Image != null) return page.Image;
            if (ImageList != null && page.ImageIndex >= 0 && page.ImageIndex < ImageList.Images.Count)
                return ImageList.Images[page.ImageIndex];
            return null;
        }

        // The tab rectangles of the pages that show a tab, left to right.
        private List<KeyValuePair<TabPageAdv, Rectangle>> TabRects()
        {
            var rects = new List<KeyValuePair<TabPageAdv, Rectangle>>();
            // Every shown tab goes into one row with no scroll buttons and no wrapping, so tabs
            // past the right edge are cut off; Syncfusion's TabControlAdv can scroll the row or
            // wrap it onto more rows.
            int x = 2, h = HeaderHeight - 2;
            foreach (TabPageAdv page in Pages)
            {
                if (!page.TabVisible) continue;
                int w = TextRenderer.MeasureText(page.Text ?? "", TabFontOf(page)).Width + 12;
                if (ImageOf(page) != null) w += page.ImageSize.Width + 4;
                rects.Add(new KeyValuePair<TabPageAdv, Rectangle>(page, new Rectangle(x, 2, w, h)));
                x += w + TabGap;
            }
            return rects;
        }

        private TabPageAdv TabAt(Point p)
        {
            foreach (var tab in TabRects())
                if (tab.Value.Contains(p)) return tab.Key;
            return null;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            using (var back = new SolidBrush(TabPanelBackColor)) g.FillRectangle(back, 0, 0, Width, HeaderHeight);
            foreach (var tab in TabRects())
            {
                TabPageAdv page = tab.Key;
                Rectangle r = tab.Value;
                using (var fill = new SolidBrush(page == _selected ? ActiveTabColor : InactiveTabColor)) g.FillRectangle(fill, r);
                g.DrawRectangle(SystemPens.ControlDark, r);
                Rectangle textRect = r;
                Image image = ImageOf(page);
                if (image != null)
                {
                    g.DrawImage(image, r.X + 4, r.Y + (r.Height - page.ImageSize.Height) / 2, page.ImageSize.Width, page.ImageSize.Height);
                    textRect = new Rectangle(r.X + page.ImageSize.Width + 4, r.Y, r.Width - page.ImageSize.Width - 4, r.Height);
                }
                TextRenderer.DrawText(g, page.Text, TabFontOf(page), textRect, ForeColor,
                    TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine);
            }
            g.DrawRectangle(SystemPens.ControlDark, 0, HeaderHeight - 1, Width - 1, Height - HeaderHeight);
            base.OnPaint(e);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            TabPageAdv page = TabAt(e.Location);
            if (page != null)
            {
                Focus();
                Select(page, true);
            }
            base.OnMouseDown(e);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            TabPageAdv page = ShowToolTips ? TabAt(e.Location) : null;
            if (page == _tipPage) return;
            _tipPage = page;
            _toolTip.SetToolTip(this, page == null ? null : page.ToolTipText);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) _toolTip.Dispose();
            base.Dispose(disposing);
        }
    }
}
