/*
 * Provides an owner-drawn drop-down list of KeyValuePair<string, Color> entries, each painted as a
 * colour swatch beside its name, and keeps the chosen colour in _color. AddDefaultColor and
 * AddColor fill the list, and AddColor inserts before the last item so that a trailing "选择颜色"
 * entry stays at the end. Picking an ordinary item stores its colour and raises ColorChanged only
 * when the colour actually differs. Picking "选择颜色" first reselects the previous colour, then opens
 * a ColorDialog and adds and selects the colour the user picks. The isHandleSelectIndexChanged
 * flag is cleared around programmatic selections so that OnSelectedIndexChanged ignores them.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System;

namespace RaldaZa.NetExtension.ControlEx
{
    /// <summary>
    /// 显示预定义的颜色列表，以便选择一个颜色。
    /// </summary>
    public class CADColorComboBox : ComboBox
    {
        /// <summary>
        /// One dialog is reused for every "选择颜色" pick, so it keeps its last colour between
        /// openings. It is disposed in Dispose.
        /// </summary>
        ColorDialog cdlColorDefine = new ColorDialog();

        /// <summary>
        /// This can differ from the selected item, because the Color setter stores any value even
        /// when no item matches and the selection has been cleared.
        /// </summary>
        private Color _color;
        /// <summary>
        /// 设置和获取颜色列表选定的颜色。
        /// </summary>
        public Color Color
        {
            get { return _color; }
            set
            {
                // SetCurrentColor runs while _color still holds the old value, so ColorChanged
                // fires only when a listed item matches and its colour differs from the old one.
                // _color is then overwritten whether or not a match was found.
                SetCurrentColor(value);
                _color = value;
            }
        }
        /// <summary>
        /// 获取选定条目的颜色名称。
        /// </summary>
        public string ColorName
        {
            get
            {
                // This reads the selected pair's name. It throws when nothing is selected, because
                // a null SelectedItem cannot be unboxed to the struct.
                return ((KeyValuePair<string, Color>)SelectedItem).Key;
            }
        }

        /// <summary>
        /// 选择颜色改变时触发的事件。
        /// </summary>
        public event EventHandler<EventArgs> ColorChanged;

        /// <summary>
        /// 构造函数。
        /// </summary>
        public CADColorComboBox()
        {
            // Showing each item's Key makes Text equal the item name, and OnSelectedIndexChanged
            // relies on that to recognise the "选择颜色" entry.
            this.DisplayMember = "Key";
            this.DropDownStyle = ComboBoxStyle.DropDownList;
            // OwnerDrawFixed hands all item painting to ComboBox_DrawItem.
            this.DrawMode = DrawMode.OwnerDrawFixed;
            this.DrawItem += ComboBox_DrawItem;
        }

        /// <summary>
        /// 添加一种颜色到列表，插在的“选择颜色”之前。
        /// </summary>
        /// <param name="color">一种颜色。</param>
        /// <param name="colorName">新添加的颜色的名称。</param>
        public void AddColor(Color color, string colorName = null)
        {
            // Duplicates are found with Color's == operator, which also compares the named or
            // known-colour state. So Color.Red and FromArgb(255, 0, 0) count as different colours.
            bool hasSameColor = false;
            foreach (var item in Items)
            {
                var keyValue = (KeyValuePair<string, Color>)item;
                if (keyValue.Value == color)
                {
                    hasSameColor = true;
                    break;
                }
            }

            if (hasSameColor == false)
            {
                // An unnamed colour is named by its ARGB integer. For example, opaque red
                // (0xFFFF0000) becomes "-65536".
                if (string.IsNullOrEmpty(colorName)) colorName = color.ToArgb().ToString();
                var item = new KeyValuePair<string, Color>(colorName, color);
                // Into an empty list the first colour is simply appended, and later AddColor calls
                // insert before it.
                if (Items.Count == 0)
                {
                    Items.Add(item);
                }
                else
                {
                    // Inserting at Count - 1 places the new item just before the current last one.
                    // With the 9 defaults loaded it lands at index 8, right before "选择颜色".
                    Items.Insert(Items.Count - 1, item);
                }
            }
        }

        /// <summary>
        /// 移除列表中指定名称的颜色。
        /// </summary>
        /// <returns>true:移除成功，false：移除失败。</returns>
        public bool RemoveColor(string colorName)
        {
            // A default pair has a null Key, which serves as the "not found" marker below.
            KeyValuePair<string, Color> item = new KeyValuePair<string, Color>();
            foreach (var colorItem in Items)
            {
                var keyValue = (KeyValuePair<string, Color>)colorItem;
                if (keyValue.Key == colorName)
                {
                    item = keyValue;
                    break;
                }
            }

            if (item.Key == null)
                return false;

            // Names are not unique, because AddColor checks only colours, so only the first item
            // with this name is removed.
            Items.Remove(item);
            return true;
        }
        /// <summary>
        /// 将默认预定义颜色加载到列表中，包括 ByLayer、红、黄、绿、青、蓝、洋红、白、选择颜色。
        /// </summary>
        public void AddDefaultColor()
        {
            // ByLayer uses an empty Color (ARGB 0), so its swatch is filled with a fully
            // transparent colour.
            this.Items.Add(new KeyValuePair<string, Color>("ByLayer", new Color()));
            this.Items.Add(new KeyValuePair<string, Color>("红", Color.FromArgb(255, 0, 0)));
            this.Items.Add(new KeyValuePair<string, Color>("黄", Color.FromArgb(255, 255, 0)));
            this.Items.Add(new KeyValuePair<string, Color>("绿", Color.FromArgb(0, 128, 0)));
            this.Items.Add(new KeyValuePair<string, Color>("青", Color.FromArgb(0, 255, 255)));
            this.Items.Add(new KeyValuePair<string, Color>("蓝", Color.FromArgb(0, 0, 255)));
            this.Items.Add(new KeyValuePair<string, Color>("洋红", Color.FromArgb(255, 0, 255)));
            this.Items.Add(new KeyValuePair<string, Color>("白", Color.FromArgb(255, 255, 255)));
            // This entry works as a command rather than a colour: AddColor inserts before it, and
            // selecting it opens the colour dialog.
            this.Items.Add(new KeyValuePair<string, Color>("选择颜色", Color.Transparent));
        }
        /// <summary>
        /// 设置颜色为“随层”。
        /// </summary>
        public void SetColorByLayer()
        {
            // With the guard cleared, selecting ByLayer neither raises ColorChanged nor reaches
            // base.OnSelectedIndexChanged. If there is no "ByLayer" item, both the selection and
            // _color stay unchanged.
            isHandleSelectIndexChanged = false;

            foreach (var item in Items)
            {
                var logicItem = (KeyValuePair<string, Color>)item;
                if (logicItem.Key == "ByLayer")
                {
                    SelectedItem = item;
                    _color = logicItem.Value;
                    break;
                }
            }

            isHandleSelectIndexChanged = true;
        }
        /// <summary>
        /// 设置颜色为指定颜色，如果color已在ComboBox列表中则选中该项，否则取消选中。
        /// 选中的颜色改变时触发 ColorChanged 事件。
        /// </summary>
        /// <param name="color">指定的颜色。</param>
        public void SetCurrentColor(Color color)
        {
            // This is a linear search, and the first item with an equal colour wins.
            foreach (var item in Items)
            {
                var keyValue = (KeyValuePair<string, Color>)item;
                if (keyValue.Value == color)
                {
                    isHandleSelectIndexChanged = false;

                    // The comparison happens before _color is overwritten, so reselecting the
                    // current colour raises nothing.
                    var isDifferent = this.Color != keyValue.Value;

                    _color = keyValue.Value;
                    SelectedItem = item;

                    if (isDifferent && ColorChanged != null)
                    {
                        ColorChanged(this, new EventArgs());
                    }
                    isHandleSelectIndexChanged = true;
                    return;
                }
            }
            // With no match the selection is cleared and _color is left as it was. The resulting
            // index change returns early in OnSelectedIndexChanged because the index is -1.
            this.SelectedIndex = -1;
        }

        /// <summary>
        /// While this flag is false, OnSelectedIndexChanged ignores selection changes. Each method
        /// that clears it sets it back to true before it returns.
        /// </summary>
        bool isHandleSelectIndexChanged = true;
        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            if ((isHandleSelectIndexChanged == false) || (this.SelectedIndex == -1))
                return;
            
            // Text holds the Key of the selected item, so this branch runs only for the dialog
            // entry.
            if (this.Text == "选择颜色")
            {
                isHandleSelectIndexChanged = false; //因为确定选择颜色弹出窗体的过程需要时间，这个过程中可能修改了其他Item，导致SelectedIndex又修改了，形成重复触发 ColorChanged 的问题。

                //为了防止 cdlColorDefine 选择颜色不成功时，界面不刷新，先恢复原值。
                this.SetCurrentColor(_color);

                // If the dialog is cancelled, only the reselection above remains, so the list
                // shows the previous colour again.
                if (cdlColorDefine.ShowDialog() == DialogResult.OK)
                {
                    // AddColor skips a colour that is already listed, so SetCurrentColor always
                    // finds an item. It raises ColorChanged only if that colour differs from
                    // _color.
                    AddColor(cdlColorDefine.Color);
                    SetCurrentColor(cdlColorDefine.Color);
                }

                isHandleSelectIndexChanged = true;
            }
            else
            {   
                // This is the ordinary path: store the item's colour and notify only on a real
                // change.
                var kv = ((KeyValuePair<string, Color>)SelectedItem);
                var isDifferent = _color != kv.Value;
                _color = kv.Value;
                if (isDifferent && ColorChanged != null)
                {
                    ColorChanged(this, new EventArgs());
                }
            }

            // The early return above skips this call, so SelectedIndexChanged subscribers get no
            // event for a guarded or cleared selection.
            base.OnSelectedIndexChanged(e);
        }

        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
            cdlColorDefine.Dispose();
        }

        /// <summary>
        /// 处理下拉框中的 DrawItem事件，以便下拉列表显示颜色。
        /// </summary>
        void ComboBox_DrawItem(object sender, DrawItemEventArgs e)
        {
            // An index of -1 occurs when the closed box has no selection, and then nothing is
            // drawn.
            if (e.Index < 0)
                return;
            var item = (KeyValuePair<string, Color>)Items[e.Index];

            SolidBrush brush = new SolidBrush(item.Value);
            Rectangle rect = e.Bounds;
            // The bounds shrink by 2 px on each side, the swatch is 20 px wide, and the text
            // starts 2 px after it. For example, bounds (0,0,120,18) give rect (2,2,116,14),
            // swatch (2,2,20,14) and text at (24,0).
            rect.Inflate(-2, -2);
            Rectangle rect1 = new Rectangle(rect.Location, new Size(20, rect.Height));

            e.Graphics.FillRectangle(brush, rect1);

            e.Graphics.DrawRectangle(Pens.Black, rect1);

            e.Graphics.DrawString(item.Key, e.Font, Brushes.Black, rect.X + 22, rect.Y - 2);

            // A white swatch gets a black triangle over its lower-left half, with corners at the
            // top-left, bottom-left and bottom-right.
            if (item.Key == "白")
            {
                e.Graphics.FillPolygon(Brushes.Black, new Point[] { rect1.Location, new Point(rect1.Location.X, rect1.Location.Y + rect1.Height), new Point(rect1.Location.X + rect1.Width, rect1.Location.Y + rect1.Height) });
            }
            else if (item.Key == "选择颜色")
            {
                // The dialog entry's transparent swatch is painted over with a horizontal
                // white-to-black gradient (angle 0).
                System.Drawing.Drawing2D.LinearGradientBrush linBrush = new System.Drawing.Drawing2D.LinearGradientBrush(rect1, Color.White, Color.Black, 0.00f);

                e.Graphics.FillRectangle(linBrush, rect1);
            }
        }
    }
}
