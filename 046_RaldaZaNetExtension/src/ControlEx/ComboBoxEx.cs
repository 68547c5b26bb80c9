/*
 * Widens the drop-down list to fit its longest item and shows the current text as a tooltip on
 * mouse enter, but only when that text is wider than the control.
 */
using System;
using System.Linq;
using System.Windows.Forms;

namespace RaldaZa.NetExtension.ControlEx
{
    /// <summary>
    /// 下拉列表项提示的组合框/下拉列表框。
    /// </summary>
    public class ComboBoxEx : ComboBox
    {
        /// <summary>
        /// 构造函数。
        /// </summary>
        public ComboBoxEx()
        {
            tipItem.SetToolTip(this, this.Text);
            this.MouseEnter += ComboboxEx_MouseEnter;
            tipItem.Popup += tipItem_Popup;
        }

        #region 重写方法
        protected override void OnDropDown(EventArgs e)
        {
            base.OnDropDown(e);
            if (this.Items.Count == 0)
                return;
            int maxWidth = 0;
            foreach (object o in Items)
            {
                // GetItemText honours DisplayMember, so the width is measured from the text the
                // list actually shows.
                maxWidth = Math.Max(maxWidth, TextRenderer.MeasureText(GetItemText(o), this.Font).Width);
            }
            // When there are more items than MaxDropDownItems, the list gets a scroll bar. For
            // example, a longest item of 150 px plus a 17 px bar gives 167, and a 200 px wide box
            // still uses 200.
            if (this.Items.Count > MaxDropDownItems)
            {
                maxWidth += System.Windows.Forms.SystemInformation.VerticalScrollBarWidth;
            }
            if (maxWidth < this.Width)
            {
                maxWidth = this.Width;
            }
            DropDownWidth = maxWidth;
        }
        #endregion

        /// <summary>
        /// 集成实现的“Mouse.Enter”事件，弹出文本提示框。
        /// </summary>
        private void ComboboxEx_MouseEnter(object sender, EventArgs e)
        {
            tipItem.Show(this.Text, (IWin32Window)this);
        }

        /// <summary>
        /// 集成实现的“Popup”事件。
        /// </summary>
        private void tipItem_Popup(object sender, PopupEventArgs e)
        {
            // The popup is cancelled when the text fits within the control's width.
            if (TextRenderer.MeasureText(this.Text, this.Font).Width < this.Width)
            {
                e.Cancel = true;
            }
        }

        /// <summary>
        /// 为当前组合框提供完全自定义的提示文本信息。
        /// </summary>
        private ToolTip tipItem = new ToolTip();
    }
}
