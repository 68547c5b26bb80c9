// Stand-in for the DevExpress.XtraTreeList assembly: the tree list look-up editor (a drop-down that shows a tree
// list and takes the value of the node picked). Not served here; written from this program's callers.
using System;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraTreeList;
using DevExpress.XtraTreeList.Nodes;

namespace DevExpress.XtraEditors.Repository
{
    public partial class RepositoryItemTreeListLookUpEdit : RepositoryItemPopupBase
    {
        TreeList treeList;
        public override string EditorTypeName => "TreeListLookUpEdit";
        internal override BaseEdit CreateEditorCore() => new TreeListLookUpEdit();
        /// <summary>The tree list shown in the drop-down.</summary>
        public TreeList TreeList { get => treeList ?? (treeList = new TreeList()); set => treeList = value; }
        public string DisplayMember { get; set; } = "";
        public string ValueMember { get; set; } = "";
        public object DataSource { get => TreeList.DataSource; set => TreeList.DataSource = value; }
        public bool AutoExpandAllNodes { get; set; }
        internal TreeListNode FindNode(object value)
        {
            foreach (var n in TreeList.GetNodeList())
            {
                object v = string.IsNullOrEmpty(ValueMember) ? n.GetValue(0) : n.GetValue(ValueMember);
                if (Equals(v, value) || (v != null && value != null && Convert.ToString(v) == Convert.ToString(value))) return n;
            }
            return null;
        }
        public override string GetDisplayText(DevExpress.Utils.FormatInfo format, object editValue)
        {
            var n = editValue == null ? null : FindNode(editValue);
            if (n != null) return Convert.ToString(string.IsNullOrEmpty(DisplayMember) ? n.GetValue(0) : n.GetValue(DisplayMember));
            return base.GetDisplayText(format, editValue);
        }
    }
}

namespace DevExpress.XtraEditors
{
    /// <summary>A drop-down editor whose list is a tree: picking a node (click, Enter) sets EditValue to its ValueMember.</summary>
    public partial class TreeListLookUpEdit : PopupBaseEdit
    {
        public TreeListLookUpEdit() { OnPropertiesChanged(); }
        internal override RepositoryItem CreateRepositoryItem() => new RepositoryItemTreeListLookUpEdit();
        public new RepositoryItemTreeListLookUpEdit Properties => (RepositoryItemTreeListLookUpEdit)base.Properties;
        internal override void OnPropertiesChanged() { base.OnPropertiesChanged(); if (Box != null) Box.ReadOnly = true; }
        internal override void UpdateDisplay()
        {
            if (Box == null) return;
            Syncing++; try { Box.Text = EditValue == null || EditValue is DBNull ? "" : Properties.GetDisplayText(EditValue); } finally { Syncing--; }
        }
        TreeListNode picked;
        internal override Control CreatePopupContent()
        {
            var tl = Properties.TreeList;
            tl.Parent?.Controls.Remove(tl);
            tl.Size = new Size(Math.Max(Width, 200), 220);
            if (Properties.AutoExpandAllNodes) tl.ExpandAll();
            var cur = Properties.FindNode(EditValue);
            if (cur != null) tl.FocusedNode = cur;
            picked = null;
            tl.RowClick -= Pick; tl.RowClick += Pick;
            tl.KeyDown -= PickKey; tl.KeyDown += PickKey;
            return tl;
        }
        void Pick(object sender, RowClickEventArgs e) { if (e.Button == MouseButtons.Left && e.Clicks >= 1 && e.Node != null) { picked = e.Node; ClosePopup(); } }
        void PickKey(object sender, KeyEventArgs e) { if (e.KeyCode == Keys.Enter) { picked = Properties.TreeList.FocusedNode; ClosePopup(); } }
        internal override void OnPopupClosing(DevExpress.XtraEditors.PopupCloseMode mode)
        {
            if (picked == null || mode == DevExpress.XtraEditors.PopupCloseMode.Cancel) return;
            var v = string.IsNullOrEmpty(Properties.ValueMember) ? picked.GetValue(0) : picked.GetValue(Properties.ValueMember);
            SetEditValue(v, true);
        }
    }
}
