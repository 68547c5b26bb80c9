// Stand-in for the TreeListView WinForms control (a list view whose rows form a tree), used by 021, 034, 048, 058,
// 074 and 079 in the namespace System.Windows.Forms, as they name it. Written from those callers, on the WinForms
// ListView: the tree's items are ListView rows (TreeListViewItem is a ListViewItem with sub-items); the rows of
// collapsed branches are taken out of the list. The first column is drawn indented by level with a +/- box for items
// that have children; a click on the box, a double click (ExpandMethod EntireItemDbleClick) or the +/-/left/right keys
// open and close a branch. Each item collection keeps its items sorted by a column's text unless its SortOrder is
// None (the top-level items sort ascending unless told otherwise; an item's children sort like the collection the
// item is in, unless told otherwise).
using System;
using System.Collections;
using System.Drawing;

namespace System.Windows.Forms
{
    public enum TreeListViewExpandMethod
    {
        None,
        EntireItemDbleClick
    }

    public partial class TreeListView : ListView
    {
        private const int IndentWidth = 16;
        private readonly TreeListViewItemCollection items;

        public TreeListView()
        {
            items = new TreeListViewItemCollection(this);
            View = View.Details;
            OwnerDraw = true;
            ExpandMethod = TreeListViewExpandMethod.None;
        }

        /// <summary>The top-level items of the tree.</summary>
        public new TreeListViewItemCollection Items
        {
            get { return items; }
        }

        /// <summary>The number of items in the tree, at every level.</summary>
        public int ItemsCount
        {
            get { return items.CountAll(); }
        }

        public TreeListViewExpandMethod ExpandMethod { get; set; }

        /// <summary>How the top-level items are sorted (their Column and SortOrder).</summary>
        public TreeListViewItemCollection.TreeListViewItemCollectionComparer Comparer
        {
            get { return items.Comparer; }
            set
            {
                items.Comparer = value;
                if (value != null) items.SortOrder = value.SortOrder;
            }
        }

        public TreeListViewItem GetItemAt(Point point)
        {
            return base.GetItemAt(point.X, point.Y) as TreeListViewItem;
        }

        public void ExpandAll()
        {
            BeginUpdate();
            foreach (TreeListViewItem item in items) item.ExpandAll();
            EndUpdate();
        }

        public void CollapseAll()
        {
            BeginUpdate();
            foreach (TreeListViewItem item in items) item.CollapseAll();
            EndUpdate();
        }

        // ---- the rows of the list: the items whose parents are all expanded, in tree order ----

        internal ListViewItemCollection Rows
        {
            get { return base.Items; }
        }

        /// <summary>Puts the row of item (and the rows of its open branches) into the list, after the rows before it.</summary>
        internal void ShowRows(TreeListViewItem item)
        {
            TreeListViewItemCollection siblings = item.Parent != null ? item.Parent.Items : items;
            int k = siblings.IndexOf(item);
            int row;
            if (k > 0) row = Rows.IndexOf(siblings[k - 1].LastRow()) + 1;
            else if (item.Parent != null) row = Rows.IndexOf(item.Parent) + 1;
            else row = 0;
            BeginUpdate();
            InsertRows(item, ref row);
            EndUpdate();
        }

        private void InsertRows(TreeListViewItem item, ref int row)
        {
            if (item.ListView == null) Rows.Insert(row, item);
            row = Rows.IndexOf(item) + 1;
            if (!item.IsExpanded) return;
            foreach (TreeListViewItem child in item.Items) InsertRows(child, ref row);
        }

        /// <summary>Takes the rows of item's children (and of their branches) out of the list.</summary>
        internal void HideChildRows(TreeListViewItem item)
        {
            BeginUpdate();
            foreach (TreeListViewItem child in item.Items) HideRows(child);
            EndUpdate();
        }

        internal void HideRows(TreeListViewItem item)
        {
            foreach (TreeListViewItem child in item.Items) HideRows(child);
            if (item.ListView == this) Rows.Remove(item);
        }

        // ---- drawing ----

        protected override void OnDrawColumnHeader(DrawListViewColumnHeaderEventArgs e)
        {
            e.DrawDefault = true;
            base.OnDrawColumnHeader(e);
        }

        protected override void OnDrawItem(DrawListViewItemEventArgs e)
        {
            e.DrawDefault = View != View.Details;
            base.OnDrawItem(e);
        }

        protected override void OnDrawSubItem(DrawListViewSubItemEventArgs e)
        {
            TreeListViewItem item = e.Item as TreeListViewItem;
            if (item == null)
            {
                e.DrawDefault = true;
                base.OnDrawSubItem(e);
                return;
            }
            Rectangle bounds = e.Bounds;
            bool selected = item.Selected && (FullRowSelect || e.ColumnIndex == 0);
            Color back = selected ? SystemColors.Highlight : (e.SubItem != null ? e.SubItem.BackColor : item.BackColor);
            Color fore = selected ? SystemColors.HighlightText : (e.SubItem != null ? e.SubItem.ForeColor : item.ForeColor);
            using (SolidBrush b = new SolidBrush(back)) e.Graphics.FillRectangle(b, bounds);
            int x = bounds.Left;
            if (e.ColumnIndex == 0)
            {
                x += item.Level * IndentWidth;
                if (item.Items.Count > 0)
                {
                    Rectangle box = GlyphBox(bounds, item.Level);
                    e.Graphics.FillRectangle(Brushes.White, box);
                    e.Graphics.DrawRectangle(SystemPens.ControlDark, box);
                    int my = box.Top + box.Height / 2, mx = box.Left + box.Width / 2;
                    e.Graphics.DrawLine(SystemPens.ControlText, box.Left + 2, my, box.Right - 2, my);
                    if (!item.IsExpanded) e.Graphics.DrawLine(SystemPens.ControlText, mx, box.Top + 2, mx, box.Bottom - 2);
                }
                x += IndentWidth;
                if (SmallImageList != null && item.ImageIndex >= 0 && item.ImageIndex < SmallImageList.Images.Count)
                {
                    SmallImageList.Draw(e.Graphics, x, bounds.Top + (bounds.Height - SmallImageList.ImageSize.Height) / 2, item.ImageIndex);
                    x += SmallImageList.ImageSize.Width + 2;
                }
            }
            string text = e.SubItem != null ? e.SubItem.Text : item.Text;
            Rectangle textBounds = new Rectangle(x, bounds.Top, Math.Max(0, bounds.Right - x), bounds.Height);
            TextFormatFlags flags = TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.SingleLine;
            HorizontalAlignment align = e.ColumnIndex < Columns.Count ? Columns[e.ColumnIndex].TextAlign : HorizontalAlignment.Left;
            if (align == HorizontalAlignment.Right) flags |= TextFormatFlags.Right;
            else if (align == HorizontalAlignment.Center) flags |= TextFormatFlags.HorizontalCenter;
            TextRenderer.DrawText(e.Graphics, text, e.SubItem != null ? e.SubItem.Font : item.Font, textBounds, fore, flags);
            if (item.Focused && e.ColumnIndex == 0) ControlPaint.DrawFocusRectangle(e.Graphics, bounds);
            base.OnDrawSubItem(e);
        }

        private static Rectangle GlyphBox(Rectangle rowBounds, int level)
        {
            return new Rectangle(rowBounds.Left + level * IndentWidth + 3, rowBounds.Top + (rowBounds.Height - 9) / 2, 8, 8);
        }

        // ---- opening and closing branches ----

        protected override void OnMouseDown(MouseEventArgs e)
        {
            TreeListViewItem item = GetItemAt(e.Location);
            if (item != null && item.Items.Count > 0 && e.Button == MouseButtons.Left)
            {
                Rectangle box = GlyphBox(item.GetBounds(ItemBoundsPortion.Entire), item.Level);
                box.Inflate(3, 3);
                if (box.Contains(e.Location)) item.Toggle();
            }
            base.OnMouseDown(e);
        }

        protected override void OnDoubleClick(EventArgs e)
        {
            base.OnDoubleClick(e);
            if (ExpandMethod != TreeListViewExpandMethod.EntireItemDbleClick) return;
            TreeListViewItem item = FocusedItem as TreeListViewItem;
            if (item != null && item.Items.Count > 0) item.Toggle();
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            TreeListViewItem item = FocusedItem as TreeListViewItem;
            if (item != null && !e.Handled)
            {
                if ((e.KeyCode == Keys.Add || e.KeyCode == Keys.Right) && item.Items.Count > 0 && !item.IsExpanded)
                {
                    item.Expand();
                    e.Handled = true;
                }
                else if ((e.KeyCode == Keys.Subtract || e.KeyCode == Keys.Left) && item.IsExpanded)
                {
                    item.Collapse();
                    e.Handled = true;
                }
            }
            base.OnKeyDown(e);
        }
    }

    public partial class TreeListViewItem : ListViewItem
    {
        private readonly TreeListViewItemCollection items;
        private bool expanded;

        public TreeListViewItem()
        {
            items = new TreeListViewItemCollection(this);
        }

        public TreeListViewItem(string text) : base(text)
        {
            items = new TreeListViewItemCollection(this);
        }

        /// <summary>A sub-item (cell) of a TreeListViewItem.</summary>
        public partial class TreeListViewSubItem : ListViewSubItem
        {
        }

        /// <summary>The children of this item.</summary>
        public TreeListViewItemCollection Items
        {
            get { return items; }
        }

        /// <summary>The item this one is a child of; Nothing for a top-level item.</summary>
        public TreeListViewItem Parent { get; internal set; }

        /// <summary>The tree the item is in (through its parents), or Nothing.</summary>
        internal TreeListView TreeListView
        {
            get
            {
                TreeListViewItem top = this;
                while (top.Parent != null) top = top.Parent;
                return top.Owner;
            }
        }

        internal TreeListView Owner { get; set; }

        /// <summary>0 for a top-level item, 1 for its children, and so on.</summary>
        public int Level
        {
            get { return Parent == null ? 0 : Parent.Level + 1; }
        }

        public int ChildrenCount
        {
            get { return items.Count; }
        }

        public bool IsExpanded
        {
            get { return expanded; }
        }

        public void Expand()
        {
            if (expanded) return;
            expanded = true;
            TreeListView tree = TreeListView;
            if (tree != null && ListView == tree && items.Count > 0) tree.ShowRows(this);
        }

        public void Collapse()
        {
            if (!expanded) return;
            expanded = false;
            TreeListView tree = TreeListView;
            if (tree != null && ListView == tree) tree.HideChildRows(this);
        }

        internal void ExpandAll()
        {
            Expand();
            foreach (TreeListViewItem child in items) child.ExpandAll();
        }

        internal void CollapseAll()
        {
            foreach (TreeListViewItem child in items) child.CollapseAll();
            Collapse();
        }

        internal void Toggle()
        {
            if (expanded) Collapse();
            else Expand();
        }

        /// <summary>The last row shown for this item: its own, or that of the last open descendant.</summary>
        internal TreeListViewItem LastRow()
        {
            TreeListViewItem last = this;
            while (last.expanded && last.items.Count > 0) last = last.items[last.items.Count - 1];
            return last;
        }
    }

    /// <summary>The items at one level of a tree: the top-level items of a TreeListView, or the children of an item.</summary>
    public partial class TreeListViewItemCollection : CollectionBase
    {
        private readonly TreeListView tree;
        private readonly TreeListViewItem parent;
        private SortOrder sortOrder = SortOrder.Ascending;
        private TreeListViewItemCollectionComparer comparer = new TreeListViewItemCollectionComparer();
        private bool sortSet, comparerSet;

        internal TreeListViewItemCollection(TreeListView tree)
        {
            this.tree = tree;
        }

        internal TreeListViewItemCollection(TreeListViewItem parent)
        {
            this.parent = parent;
        }

        /// <summary>Compares two items by the text of a column; SortOrder Descending turns the order round.</summary>
        public partial class TreeListViewItemCollectionComparer : IComparer
        {
            public TreeListViewItemCollectionComparer()
            {
                SortOrder = SortOrder.Ascending;
            }

            public int Column { get; set; }
            public SortOrder SortOrder { get; set; }

            public int Compare(object x, object y)
            {
                return Compare(x as ListViewItem, y as ListViewItem, SortOrder);
            }

            internal int Compare(ListViewItem a, ListViewItem b, SortOrder order)
            {
                if (order == SortOrder.None) return 0;
                int c = string.Compare(Cell(a), Cell(b), StringComparison.CurrentCulture);
                return order == SortOrder.Descending ? -c : c;
            }

            private string Cell(ListViewItem item)
            {
                if (item == null) return string.Empty;
                return Column >= 0 && Column < item.SubItems.Count ? item.SubItems[Column].Text : string.Empty;
            }
        }

        /// <summary>
        /// How the items are kept sorted. The top-level items sort ascending unless told otherwise; an item's children
        /// sort like the collection the item is in, unless told otherwise.
        /// </summary>
        public SortOrder SortOrder
        {
            get
            {
                if (sortSet || tree != null) return sortOrder;
                TreeListViewItemCollection up = Container();
                return up != null ? up.SortOrder : SortOrder.None;
            }
            set
            {
                sortOrder = value;
                sortSet = true;
                SortDeep();
            }
        }

        internal TreeListViewItemCollectionComparer Comparer
        {
            get
            {
                if (comparerSet || tree != null) return comparer;
                TreeListViewItemCollection up = Container();
                return up != null ? up.Comparer : comparer;
            }
            set
            {
                comparer = value ?? new TreeListViewItemCollectionComparer();
                comparerSet = true;
                SortDeep();
            }
        }

        /// <summary>The collection that holds the item whose children these are.</summary>
        private TreeListViewItemCollection Container()
        {
            if (parent == null) return null;
            if (parent.Parent != null) return parent.Parent.Items;
            return parent.Owner != null ? parent.Owner.Items : null;
        }

        public TreeListViewItem this[int index]
        {
            get { return (TreeListViewItem)InnerList[index]; }
        }

        private TreeListView Tree
        {
            get { return tree ?? parent.TreeListView; }
        }

        /// <summary>Adds the item at its sorted place (at the end when SortOrder is None) and gives its index.</summary>
        public int Add(TreeListViewItem item)
        {
            if (item.Parent != null) item.Parent.Items.Remove(item);
            else if (item.Owner != null) item.Owner.Items.Remove(item);
            SortOrder order = SortOrder;
            TreeListViewItemCollectionComparer by = Comparer;
            int index = InnerList.Count;
            if (order != SortOrder.None)
            {
                while (index > 0 && by.Compare(this[index - 1], item, order) > 0) index--;
            }
            InnerList.Insert(index, item);
            item.Parent = parent;
            item.Owner = tree;
            item.Items.SortDeep();   // its children now sort like this collection, unless told otherwise
            TreeListView view = Tree;
            if (view != null && (parent == null || (parent.IsExpanded && parent.ListView == view))) view.ShowRows(item);
            return index;
        }

        public TreeListViewItem Add(string text)
        {
            TreeListViewItem item = new TreeListViewItem(text);
            Add(item);
            return item;
        }

        internal void Remove(TreeListViewItem item)
        {
            int index = InnerList.IndexOf(item);
            if (index >= 0) RemoveAt(index);
        }

        internal int IndexOf(TreeListViewItem item)
        {
            return InnerList.IndexOf(item);
        }

        protected override void OnRemoveComplete(int index, object value)
        {
            TreeListViewItem item = (TreeListViewItem)value;
            TreeListView view = Tree;
            if (view != null) view.HideRows(item);
            item.Parent = null;
            item.Owner = null;
            base.OnRemoveComplete(index, value);
        }

        protected override void OnClear()
        {
            TreeListView view = Tree;
            foreach (TreeListViewItem item in InnerList)
            {
                if (view != null) view.HideRows(item);
                item.Parent = null;
                item.Owner = null;
            }
            base.OnClear();
        }

        /// <summary>The number of items here and below.</summary>
        internal int CountAll()
        {
            int n = InnerList.Count;
            foreach (TreeListViewItem item in InnerList) n += item.Items.CountAll();
            return n;
        }

        /// <summary>Sorts these items, and the children that sort like them.</summary>
        private void SortDeep()
        {
            Sort();
            foreach (TreeListViewItem item in InnerList)
            {
                if (!item.Items.sortSet || !item.Items.comparerSet) item.Items.SortDeep();
            }
        }

        /// <summary>Sorts the items (a stable sort: equal ones keep their order) and, when they are shown, their rows.</summary>
        private void Sort()
        {
            SortOrder order = SortOrder;
            TreeListViewItemCollectionComparer by = Comparer;
            if (order == SortOrder.None || InnerList.Count < 2) return;
            TreeListViewItem[] sorted = new TreeListViewItem[InnerList.Count];
            InnerList.CopyTo(sorted);
            for (int i = 1; i < sorted.Length; i++)
            {
                TreeListViewItem x = sorted[i];
                int j = i - 1;
                while (j >= 0 && by.Compare(sorted[j], x, order) > 0)
                {
                    sorted[j + 1] = sorted[j];
                    j--;
                }
                sorted[j + 1] = x;
            }
            TreeListView view = Tree;
            bool shown = view != null && sorted[0].ListView == view;
            if (shown)
            {
                view.BeginUpdate();
                foreach (TreeListViewItem item in sorted) view.HideRows(item);
            }
            InnerList.Clear();
            InnerList.AddRange(sorted);
            if (shown)
            {
                foreach (TreeListViewItem item in sorted) view.ShowRows(item);
                view.EndUpdate();
            }
        }
    }
}
