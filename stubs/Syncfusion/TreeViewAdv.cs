// Stands in for Syncfusion Windows Forms (Syncfusion.Windows.Forms.Tools: TreeViewAdv, TreeNodeAdv,
// TreeNodeAdvCollection, TreeNodeAdvStyleInfo and the tree's event arguments). Not the vendor's code:
// written from the calls that 002_Ellaza/src makes. An owner-drawn control: each shown node is a row
// with a plus/minus box, a check box or an option button, and its text. A click on the box expands or
// collapses, on the check box ticks, on the option button options the node (and un-options its
// siblings), on the text selects. Every change of Checked or Optioned raises AfterCheck: with the
// user's action for a click or the space bar, with Unknown when the program sets it. A node's
// ShowCheckBox and InteractiveCheckBox default to the tree's ShowCheckBoxes and InteractiveCheckBoxes;
// ticking an interactive node by hand ticks its children that show check boxes as well.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Syncfusion.Drawing;
using Syncfusion.Windows.Forms;

namespace Syncfusion.Windows.Forms.Tools
{
    public enum TreeViewAdvAction { Unknown, ByMouse, ByKeyboard }

    public class TreeNodeAdvEventArgs : EventArgs
    {
        public TreeNodeAdvEventArgs(TreeNodeAdv node, TreeViewAdvAction action) { Node = node; Action = action; }

        public TreeNodeAdv Node { get; }
        public TreeViewAdvAction Action { get; }
    }

    public delegate void TreeNodeAdvEventHandler(object sender, TreeNodeAdvEventArgs e);

    public class TreeViewAdvNodeEventArgs : EventArgs
    {
        public TreeViewAdvNodeEventArgs(TreeNodeAdv node) { Node = node; }

        public TreeNodeAdv Node { get; }
    }

    public delegate void TreeViewAdvNodeEventHandler(object sender, TreeViewAdvNodeEventArgs e);

    // The style a node hands to its children; the program only sets this flag.
    public class TreeNodeAdvStyleInfo
    {
        public bool EnsureDefaultOptionedChild { get; set; }
    }

    public class TreeNodeAdvCollection : IEnumerable
    {
        private readonly List<TreeNodeAdv> _items = new List<TreeNodeAdv>();

        internal TreeNodeAdvCollection(TreeNodeAdv owner, TreeViewAdv tree) { Owner = owner; Tree = tree; }

        internal TreeNodeAdv Owner { get; }
        internal TreeViewAdv Tree { get; }
        internal List<TreeNodeAdv> Items => _items;

        internal TreeViewAdv TreeView => Owner != null ? Owner.TreeView : Tree;

        public int Count => _items.Count;

        public TreeNodeAdv this[int index] => _items[index];

        public void Add(TreeNodeAdv node)
        {
            if (node.Collection != null) node.Collection.Remove(node);
            node.Collection = this;
            _items.Add(node);
            if (Owner != null) Owner.EnsureOptionedChild();
            TreeView?.NodesChanged();
        }

        public void AddRange(TreeNodeAdv[] nodes)
        {
            foreach (TreeNodeAdv node in nodes) Add(node);
        }

        public void Remove(TreeNodeAdv node)
        {
            if (node == null || !_items.Remove(node)) return;
            TreeView?.NodeRemoved(node);
            node.Collection = null;
            TreeView?.NodesChanged();
        }

        public void Clear()
        {
            foreach (TreeNodeAdv node in _items.ToArray()) Remove(node);
        }

        // Enumerates a copy, so nodes can be removed while the program walks them.
        public IEnumerator GetEnumerator() => _items.ToArray().GetEnumerator();
    }

    public class TreeNodeAdv
    {
        private string _text = "";
        private Font _font;
        private bool _enabled = true;
        private bool _expanded;
        private CheckState _checkState;
        private bool _optioned;
        private bool? _showCheckBox;
        private bool? _interactiveCheckBox;
        private bool _showOptionButton;
        private bool _ensureDefaultOptionedChild = true;
        private TreeNodeAdvCollection _nodes;

        public TreeNodeAdv() { ShowPlusMinus = true; }

        public TreeNodeAdv(string text) : this() { _text = text ?? ""; }

        internal TreeNodeAdvCollection Collection { get; set; }

        internal TreeViewAdv TreeView => Collection?.TreeView;

        public string Text
        {
            get { return _text; }
            set { _text = value ?? ""; Changed(); }
        }

        public object Tag { get; set; }

        public Font Font
        {
            get { return _font ?? TreeView?.Font ?? Control.DefaultFont; }
            set { _font = value; Changed(); }
        }

        public bool Enabled
        {
            get { return _enabled; }
            set { _enabled = value; Changed(); }
        }

        public bool Expanded
        {
            get { return _expanded; }
            set { _expanded = value; Changed(); }
        }

        public void Expand() { Expanded = true; }

        public bool ShowPlusMinus { get; set; }

        public TreeNodeAdvCollection Nodes => _nodes ?? (_nodes = new TreeNodeAdvCollection(this, null));

        public bool HasChildren => _nodes != null && _nodes.Count > 0;

        public TreeNodeAdv Parent => Collection?.Owner;

        public TreeNodeAdv FirstNode => HasChildren ? _nodes[0] : null;

        public TreeNodeAdv LastNode => HasChildren ? _nodes[_nodes.Count - 1] : null;

        // Top-level nodes are at level 1.
        public int Level => Parent == null ? 1 : Parent.Level + 1;

        public bool ShowCheckBox
        {
            get { return _showCheckBox ?? TreeView?.ShowCheckBoxes ?? true; }
            set { _showCheckBox = value; Changed(); }
        }

        public bool InteractiveCheckBox
        {
            get { return _interactiveCheckBox ?? TreeView?.InteractiveCheckBoxes ?? false; }
            set { _interactiveCheckBox = value; }
        }

        public bool ShowOptionButton
        {
            get { return _showOptionButton; }
            set
            {
                _showOptionButton = value;
                Parent?.EnsureOptionedChild();
                Changed();
            }
        }

        public CheckState CheckState
        {
            get { return _checkState; }
            set { SetCheckState(value, TreeViewAdvAction.Unknown); }
        }

        public bool Checked
        {
            get { return _checkState == CheckState.Checked; }
            set { SetCheckState(value ? CheckState.Checked : CheckState.Unchecked, TreeViewAdvAction.Unknown); }
        }

        public bool Optioned
        {
            get { return _optioned; }
            set { SetOptioned(value, TreeViewAdvAction.Unknown); }
        }

        // The child that is optioned, or Nothing.
        public TreeNodeAdv OptionedChild
        {
            get
            {
                foreach (TreeNodeAdv child in Nodes.Items)
                    if (child._optioned) return child;
                return null;
            }
        }

        // When set, one of the children that show an option button is always optioned: the first,
        // unless the program or the user has chosen another.
        public bool EnsureDefaultOptionedChild
        {
            get { return _ensureDefaultOptionedChild; }
            set { _ensureDefaultOptionedChild = value; EnsureOptionedChild(); }
        }

        /// <summary>
        /// Nothing in this stub reads this style, so setting its flag changes no child; Syncfusion
        /// applies a node's ChildStyle to that node's children.
        /// </summary>
        public TreeNodeAdvStyleInfo ChildStyle { get; } = new TreeNodeAdvStyleInfo();

        internal void SetCheckState(CheckState state, TreeViewAdvAction action)
        {
            if (_checkState == state) return;
            _checkState = state;
            Changed();
            TreeView?.OnAfterCheck(new TreeNodeAdvEventArgs(this, action));
        }

        internal void SetOptioned(bool value, TreeViewAdvAction action)
        {
            if (_optioned == value) return;
            if (value && Collection != null)
                foreach (TreeNodeAdv sibling in Collection.Items.ToArray())
                    if (sibling != this) sibling.SetOptioned(false, action);
            _optioned = value;
            Changed();
            TreeView?.OnAfterCheck(new TreeNodeAdvEventArgs(this, action));
        }

        internal void EnsureOptionedChild()
        {
            if (!_ensureDefaultOptionedChild || _nodes == null) return;
            TreeNodeAdv first = null;
            foreach (TreeNodeAdv child in _nodes.Items)
            {
                if (!child._showOptionButton) continue;
                if (child._optioned) return;
                if (first == null) first = child;
            }
            if (first != null) first._optioned = true;
        }

        internal void CollapseAll()
        {
            _expanded = false;
            if (_nodes != null)
                foreach (TreeNodeAdv child in _nodes.Items) child.CollapseAll();
        }

        internal bool Contains(TreeNodeAdv node)
        {
            for (TreeNodeAdv n = node; n != null; n = n.Parent)
                if (n == this) return true;
            return false;
        }

        private void Changed() => TreeView?.NodesChanged();
    }

    public class TreeViewAdv : Control, ISupportInitialize
    {
        private const int Indent = 16;
        private const int GlyphSize = 13;
        private readonly TreeNodeAdvCollection _nodes;
        private readonly VScrollBar _scroll = new VScrollBar();
        private readonly List<TreeNodeAdv> _rows = new List<TreeNodeAdv>();
        private bool _rowsDirty = true;
        private int _updateDepth;
        private TreeNodeAdv _selected;
        private BorderStyle _borderStyle;
        private int _itemHeight = 18;

        private enum Part { None, PlusMinus, Glyph, Text }

        public TreeViewAdv()
        {
            _nodes = new TreeNodeAdvCollection(null, this);
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw
                | ControlStyles.UserPaint | ControlStyles.Selectable, true);
            BackColor = SystemColors.Window;
            SelectedNodeForeColor = SystemColors.HighlightText;
            SelectedNodeBackground = new BrushInfo(SystemColors.Highlight);
            LineColor = SystemColors.GrayText;
            ShowCheckBoxes = true;
            HelpTextControl = new Label();
            ToolTipControl = new Label();
            _scroll.Dock = DockStyle.Right;
            _scroll.Visible = false;
            _scroll.ValueChanged += (s, e) => Invalidate();
            Controls.Add(_scroll);
        }

        public event TreeNodeAdvEventHandler AfterCheck;
        public event EventHandler AfterSelect;
        public event TreeViewAdvNodeEventHandler AfterExpand;
        public event TreeViewAdvNodeEventHandler AfterCollapse;

        public TreeNodeAdvCollection Nodes => _nodes;

        public TreeNodeAdv SelectedNode
        {
            get { return _selected; }
            set
            {
                if (_selected == value) return;
                _selected = value;
                EnsureVisible(value);
                Invalidate();
                AfterSelect?.Invoke(this, EventArgs.Empty);
            }
        }

        public bool ShowCheckBoxes { get; set; }
        public bool InteractiveCheckBoxes { get; set; }
        public BrushInfo BackgroundColor { get; set; }
        public BrushInfo SelectedNodeBackground { get; set; }
        public Color SelectedNodeForeColor { get; set; }
        public Color LineColor { get; set; }
        public DashStyle LineStyle { get; set; }
        public int GutterSpace { get; set; }
        /// <summary>
        /// HotTracking is only stored here, and nothing happens as the mouse moves over the rows;
        /// in Syncfusion, setting it highlights the node under the mouse.
        /// </summary>
        public bool HotTracking { get; set; }
        public bool IgnoreThemeBackground { get; set; }
        /// <summary>
        /// ThemesEnabled is only stored and the tree is drawn the same either way, unlike
        /// Syncfusion, which draws with the system's visual styles when it is set.
        /// </summary>
        public bool ThemesEnabled { get; set; }
        public AccelerateScrollingBehavior AccelerateScrolling { get; set; }
        /// <summary>
        /// LeftImageList is only stored and no images are drawn beside the nodes; Syncfusion shows
        /// images from this list to the left of each node that names them.
        /// </summary>
        public ImageList LeftImageList { get; set; }
        /// <summary>
        /// These two labels are created once and never shown, filled or placed anywhere, unlike
        /// Syncfusion, where they show a node's help text and tool tip.
        /// </summary>
        public Label HelpTextControl { get; }
        public Label ToolTipControl { get; }

        public int ItemHeight
        {
            get { return _itemHeight; }
            set { _itemHeight = Math.Max(value, 1); NodesChanged(); }
        }

        public BorderStyle BorderStyle
        {
            get { return _borderStyle; }
            set { _borderStyle = value; Invalidate(); }
        }

        public void BeginInit() { }

        public void EndInit() { NodesChanged(); }

        public void BeginUpdate() { _updateDepth++; }

        public void EndUpdate()
        {
            if (_updateDepth > 0) _updateDepth--;
            NodesChanged();
        }

        public void CollapseAll()
        {
            foreach (TreeNodeAdv node in _nodes.Items) node.CollapseAll();
            NodesChanged();
        }

        internal void OnAfterCheck(TreeNodeAdvEventArgs e) => AfterCheck?.Invoke(this, e);

        internal void NodesChanged()
        {
            _rowsDirty = true;
            if (_updateDepth > 0) return;
            UpdateScrollBar();
            Invalidate();
        }

        internal void NodeRemoved(TreeNodeAdv node)
        {
            if (_selected != null && node.Contains(_selected)) _selected = null;
        }

        // The nodes that are shown (every ancestor expanded), top to bottom.
        private List<TreeNodeAdv> Rows
        {
            get
            {
                if (_rowsDirty)
                {
                    _rows.Clear();
                    AddRows(_nodes);
                    _rowsDirty = false;
                }
                return _rows;
            }
        }

        private void AddRows(TreeNodeAdvCollection nodes)
        {
            foreach (TreeNodeAdv node in nodes.Items)
            {
                _rows.Add(node);
                if (node.Expanded && node.HasChildren) AddRows(node.Nodes);
            }
        }

        private Rectangle Inner => BorderStyle == BorderStyle.None ? ClientRectangle : Rectangle.Inflate(ClientRectangle, -1, -1);

        private void UpdateScrollBar()
        {
            int total = Rows.Count * _itemHeight;
            int page = Math.Max(Inner.Height, 1);
            _scroll.Visible = total > page;
            _scroll.LargeChange = page;
            _scroll.SmallChange = _itemHeight;
            _scroll.Maximum = Math.Max(total - 1, 0);
            if (_scroll.Value > Math.Max(total - page, 0)) _scroll.Value = Math.Max(total - page, 0);
            if (!_scroll.Visible) _scroll.Value = 0;
        }

        private void EnsureVisible(TreeNodeAdv node)
        {
            int row = node == null ? -1 : Rows.IndexOf(node);
            if (row < 0 || !_scroll.Visible) return;
            int top = row * _itemHeight, page = Inner.Height;
            if (top < _scroll.Value) _scroll.Value = top;
            else if (top + _itemHeight > _scroll.Value + page)
                _scroll.Value = Math.Min(top + _itemHeight - page, _scroll.Maximum - page + 1);
        }

        private bool HasGlyph(TreeNodeAdv node) => node.ShowOptionButton || node.ShowCheckBox;

        // The pieces of a row: plus/minus box, check box or option button, text.
        private void RowLayout(TreeNodeAdv node, int row, out Rectangle plusMinus, out Rectangle glyph, out Rectangle text)
        {
            Rectangle inner = Inner;
            int y = inner.Top + row * _itemHeight - _scroll.Value;
            int x = inner.Left + 2 + GutterSpace + (node.Level - 1) * Indent;
            plusMinus = new Rectangle(x + (Indent - 9) / 2, y + (_itemHeight - 9) / 2, 9, 9);
            x += Indent;
            glyph = Rectangle.Empty;
            if (HasGlyph(node))
            {
                glyph = new Rectangle(x, y + (_itemHeight - GlyphSize) / 2, GlyphSize, GlyphSize);
                x += GlyphSize + 3;
            }
            int width = TextRenderer.MeasureText(node.Text, node.Font).Width + 4;
            text = new Rectangle(x, y, width, _itemHeight);
        }

        private TreeNodeAdv HitTest(Point p, out Part part)
        {
            part = Part.None;
            if (!Inner.Contains(p)) return null;
            int row = (p.Y - Inner.Top + _scroll.Value) / _itemHeight;
            if (row < 0 || row >= Rows.Count) return null;
            TreeNodeAdv node = Rows[row];
            RowLayout(node, row, out Rectangle plusMinus, out Rectangle glyph, out Rectangle text);
            if (node.HasChildren && node.ShowPlusMinus && Rectangle.Inflate(plusMinus, 3, 3).Contains(p)) part = Part.PlusMinus;
            else if (!glyph.IsEmpty && Rectangle.Inflate(glyph, 1, 1).Contains(p)) part = Part.Glyph;
            else if (p.X >= text.Left) part = Part.Text;
            return node;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            using (var back = new SolidBrush(BackgroundColor?.Color ?? BackColor)) g.FillRectangle(back, ClientRectangle);
            if (_updateDepth == 0)
            {
                Rectangle inner = Inner;
                g.SetClip(inner);
                List<TreeNodeAdv> rows = Rows;
                int first = Math.Max(_scroll.Value / _itemHeight, 0);
                for (int row = first; row < rows.Count; row++)
                {
                    RowLayout(rows[row], row, out Rectangle plusMinus, out Rectangle glyph, out Rectangle text);
                    if (text.Top > inner.Bottom) break;
                    PaintRow(g, rows[row], plusMinus, glyph, text);
                }
                g.ResetClip();
            }
            if (BorderStyle == BorderStyle.FixedSingle) ControlPaint.DrawBorder(g, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid);
            else if (BorderStyle == BorderStyle.Fixed3D) ControlPaint.DrawBorder3D(g, ClientRectangle, Border3DStyle.Sunken);
            base.OnPaint(e);
        }

        private void PaintRow(Graphics g, TreeNodeAdv node, Rectangle plusMinus, Rectangle glyph, Rectangle text)
        {
            if (node.HasChildren && node.ShowPlusMinus)
            {
                // LineColor and LineStyle only edge the plus/minus box in this stub; no lines join
                // nodes to their parents and siblings, which Syncfusion draws by default.
                using (var pen = new Pen(LineColor) { DashStyle = LineStyle })
                {
                    g.FillRectangle(Brushes.White, plusMinus);
                    g.DrawRectangle(pen, plusMinus);
                    int cx = plusMinus.Left + plusMinus.Width / 2, cy = plusMinus.Top + plusMinus.Height / 2;
                    g.DrawLine(Pens.Black, plusMinus.Left + 2, cy, plusMinus.Right - 2, cy);
                    if (!node.Expanded) g.DrawLine(Pens.Black, cx, plusMinus.Top + 2, cx, plusMinus.Bottom - 2);
                }
            }
            if (!glyph.IsEmpty)
            {
                ButtonState state = node.Enabled ? ButtonState.Normal : ButtonState.Inactive;
                if (node.ShowOptionButton)
                    ControlPaint.DrawRadioButton(g, glyph, state | (node.Optioned ? ButtonState.Checked : 0));
                else if (node.CheckState == CheckState.Indeterminate)
                    ControlPaint.DrawMixedCheckBox(g, glyph, state | ButtonState.Checked);
                else
                    ControlPaint.DrawCheckBox(g, glyph, state | (node.Checked ? ButtonState.Checked : 0));
            }
            Color fore = node.Enabled ? ForeColor : SystemColors.GrayText;
            if (node == _selected)
            {
                using (var sel = new SolidBrush(SelectedNodeBackground?.Color ?? SystemColors.Highlight)) g.FillRectangle(sel, text);
                fore = SelectedNodeForeColor;
                if (Focused) ControlPaint.DrawFocusRectangle(g, text);
            }
            TextRenderer.DrawText(g, node.Text, node.Font, text, fore,
                TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine | TextFormatFlags.NoPrefix);
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            UpdateScrollBar();
        }

        protected override void OnGotFocus(EventArgs e) { base.OnGotFocus(e); Invalidate(); }

        protected override void OnLostFocus(EventArgs e) { base.OnLostFocus(e); Invalidate(); }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            if (!_scroll.Visible) return;
            int max = _scroll.Maximum - _scroll.LargeChange + 1;
            _scroll.Value = Math.Max(0, Math.Min(max, _scroll.Value - e.Delta / 120 * 3 * _itemHeight));
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            Focus();
            TreeNodeAdv node = HitTest(e.Location, out Part part);
            if (node != null)
            {
                if (e.Button == MouseButtons.Left && part == Part.PlusMinus) ToggleExpanded(node);
                else if (e.Button == MouseButtons.Left && part == Part.Glyph) Tick(node, TreeViewAdvAction.ByMouse);
                else if (part == Part.Text && node.Enabled) SelectedNode = node;
            }
            base.OnMouseDown(e);
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            TreeNodeAdv node = HitTest(e.Location, out Part part);
            if (node != null && part == Part.Text && e.Button == MouseButtons.Left && node.HasChildren) ToggleExpanded(node);
            base.OnMouseDoubleClick(e);
        }

        protected override bool IsInputKey(Keys keyData)
        {
            switch (keyData & Keys.KeyCode)
            {
                case Keys.Up: case Keys.Down: case Keys.Left: case Keys.Right: case Keys.Space: case Keys.Home: case Keys.End:
                    return true;
            }
            return base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.Handled || e.Modifiers != Keys.None) return;
            List<TreeNodeAdv> rows = Rows;
            int row = _selected == null ? -1 : rows.IndexOf(_selected);
            switch (e.KeyCode)
            {
                case Keys.Up: if (row > 0) SelectedNode = rows[row - 1]; break;
                case Keys.Down: if (row < rows.Count - 1) SelectedNode = rows[row + 1]; break;
                case Keys.Home: if (rows.Count > 0) SelectedNode = rows[0]; break;
                case Keys.End: if (rows.Count > 0) SelectedNode = rows[rows.Count - 1]; break;
                case Keys.Left:
                    if (_selected == null) break;
                    if (_selected.Expanded && _selected.HasChildren) ToggleExpanded(_selected);
                    else if (_selected.Parent != null) SelectedNode = _selected.Parent;
                    break;
                case Keys.Right:
                    if (_selected != null && !_selected.Expanded && _selected.HasChildren) ToggleExpanded(_selected);
                    break;
                case Keys.Space:
                    if (_selected != null && HasGlyph(_selected)) Tick(_selected, TreeViewAdvAction.ByKeyboard);
                    break;
                default: return;
            }
            e.Handled = true;
        }

        private void ToggleExpanded(TreeNodeAdv node)
        {
            node.Expanded = !node.Expanded;
            if (_selected != null && !node.Expanded && node != _selected && node.Contains(_selected)) _selected = node;
            var args = new TreeViewAdvNodeEventArgs(node);
            if (node.Expanded) AfterExpand?.Invoke(this, args);
            else AfterCollapse?.Invoke(this, args);
        }

        // The user's click or space bar on a node's check box or option button.
        private void Tick(TreeNodeAdv node, TreeViewAdvAction action)
        {
            if (!node.Enabled) return;
            if (node.ShowOptionButton) node.SetOptioned(true, action);
            else SetCheckedByUser(node, !node.Checked, action);
        }

        private static void SetCheckedByUser(TreeNodeAdv node, bool value, TreeViewAdvAction action)
        {
            node.SetCheckState(value ? CheckState.Checked : CheckState.Unchecked, action);
            // Only the children follow a node ticked by hand here; the parent's check state is
            // never recomputed, whereas Syncfusion with interactive check boxes also marks the
            // parent indeterminate when its children differ.
            if (!node.InteractiveCheckBox || !node.HasChildren) return;
            foreach (TreeNodeAdv child in node.Nodes)
                if (child.Enabled && child.ShowCheckBox && !child.ShowOptionButton) SetCheckedByUser(child, value, action);
        }
    }
}
