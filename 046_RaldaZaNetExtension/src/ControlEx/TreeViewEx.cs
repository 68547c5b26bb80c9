using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace RaldaZa.NetExtension.ControlEx
{
    /// <summary>
    /// 扩展的树视图：查找节点、全选/反选勾选框、右键选中节点、可关闭双击展开/折叠。
    /// (written from the callers in 007 and 061; the first commit lacks it)
    /// </summary>
    public class TreeViewEx : TreeView
    {
        /// <summary>双击节点时是否按 TreeView 的默认方式展开/折叠（NodeMouseDoubleClick 总会触发）。</summary>
        public bool IsRaiseDoubleClick { get; set; } = true;

        /// <summary>右键单击时是否先选中鼠标下的节点。</summary>
        public bool IsSelectNodeOnRightClick { get; set; } = true;

        private bool _cancelToggle;

        /// <summary>按先序返回树中的所有节点。</summary>
        public TreeNode[] GetAllNodes()
        {
            var list = new List<TreeNode>();
            AddNodes(Nodes, list);
            return list.ToArray();
        }

        private static void AddNodes(TreeNodeCollection nodes, List<TreeNode> list)
        {
            foreach (TreeNode node in nodes)
            {
                list.Add(node);
                AddNodes(node.Nodes, list);
            }
        }

        /// <summary>按先序查找第一个满足条件的节点，找不到返回 null。</summary>
        public TreeNode FindNode(Predicate<TreeNode> match)
        {
            foreach (TreeNode node in GetAllNodes())
            {
                if (match(node)) return node;
            }
            return null;
        }

        /// <summary>按先序查找第一个文本等于 text 的节点，找不到返回 null。</summary>
        public TreeNode FindNode(string text)
        {
            return FindNode(node => node.Text == text);
        }

        /// <summary>设置所有节点的勾选状态。</summary>
        public void SetAllNodeCheckState(bool isChecked)
        {
            foreach (TreeNode node in GetAllNodes()) node.Checked = isChecked;
        }

        /// <summary>反转所有节点的勾选状态。</summary>
        public void InvertAllNodeChecked()
        {
            foreach (TreeNode node in GetAllNodes()) node.Checked = !node.Checked;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right && IsSelectNodeOnRightClick)
            {
                TreeNode node = GetNodeAt(e.X, e.Y);
                if (node != null) SelectedNode = node;
            }
            _cancelToggle = e.Clicks > 1 && !IsRaiseDoubleClick;
            base.OnMouseDown(e);
        }

        protected override void OnBeforeExpand(TreeViewCancelEventArgs e)
        {
            if (_cancelToggle && e.Action == TreeViewAction.Expand) e.Cancel = true;
            base.OnBeforeExpand(e);
        }

        protected override void OnBeforeCollapse(TreeViewCancelEventArgs e)
        {
            if (_cancelToggle && e.Action == TreeViewAction.Collapse) e.Cancel = true;
            base.OnBeforeCollapse(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            _cancelToggle = false;
        }
    }
}
