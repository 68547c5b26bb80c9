/*
 * Provides a toolbar drop-down list of colours that works like a colour combo box, with item
 * painting and DisplayMember set on the hosted ComboBox. AddDefaultColor also selects the first
 * entry, and SetColorByLayer always selects index 0 and raises ColorChanged on a change.
 * SetCurrentColor can append an unknown colour, named "颜色" plus its ARGB value, before the last
 * entry. Picking "选择颜色" opens a ColorDialog and selects or adds the chosen colour. The
 * isHandleSelectIndexChanged flag keeps programmatic selections from running the selection
 * handler.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System;
using System.Drawing.Drawing2D;

namespace RaldaZa.NetExtension.ControlEx
{
    /// <summary>
    /// 显示颜色列表，以便选择一个预定的颜色。
    /// </summary>
    public class ToolStripCADColorComboBox : ToolStripComboBox
    {
        ColorDialog cdlColorDefine = new ColorDialog();

        private Color _color;
        /// <summary>
        /// 设置和获取颜色列表选定的颜色。
        /// </summary>
        public Color Color
        {
            get { return _color; }
            set
            {
                // Passing isAdd false means an unlisted colour clears the selection, yet _color
                // still takes the value.
                SetCurrentColor(value, isAdd: false);
                _color = value;
            }
        }

        /// <summary>
        /// 指示是否选择“随层”的颜色。
        /// </summary>
        public bool IsByLayer
        {
            get
            {
                // Returns false if nothing is selected; throws if an item is not a
                // KeyValuePair<string, Color>.
                return SelectedItem != null && ((KeyValuePair<string,Color>)SelectedItem).Key == "ByLayer";
            }
        }

        /// <summary>
        /// 选择颜色改变时触发的事件。
        /// </summary>
        public event EventHandler<EventArgs> ColorChanged;

        /// <summary>
        /// 构造函数。
        /// </summary>
        public ToolStripCADColorComboBox()
        {
            // Item display and owner drawing are configured on the hosted ComboBox control.
            this.ComboBox.DisplayMember = "Key";
            this.DropDownStyle = ComboBoxStyle.DropDownList;
            this.ComboBox.DrawMode = DrawMode.OwnerDrawFixed;
            this.ComboBox.DrawItem += ComboBox_DrawItem;
        }

        /// <summary>
        /// 将默认预定义颜色加载到下拉框中，包括 ByLayer、红、黄、绿、青、蓝、洋红、白、选择颜色。
        /// </summary>
        public void AddDefaultColor()
        {
            this.Items.Add(new KeyValuePair<string, Color>("ByLayer", new Color()));
            this.Items.Add(new KeyValuePair<string, Color>("红", Color.FromArgb(255, 0, 0)));
            this.Items.Add(new KeyValuePair<string, Color>("黄", Color.FromArgb(255, 255, 0)));
            this.Items.Add(new KeyValuePair<string, Color>("绿", Color.FromArgb(0, 128, 0)));
            this.Items.Add(new KeyValuePair<string, Color>("青", Color.FromArgb(0, 255, 255)));
            this.Items.Add(new KeyValuePair<string, Color>("蓝", Color.FromArgb(0, 0, 255)));
            this.Items.Add(new KeyValuePair<string, Color>("洋红", Color.FromArgb(255, 0, 255)));
            this.Items.Add(new KeyValuePair<string, Color>("白", Color.FromArgb(255, 255, 255)));
            this.Items.Add(new KeyValuePair<string, Color>("选择颜色", Color.Transparent));
            // If the list was empty before the call, index 0 is ByLayer. Its empty colour equals
            // the initial _color, so this selection raises no ColorChanged.
            this.SelectedIndex = 0;
        }
        /// <summary>
        /// 设置颜色为“随层”，并触发 ColorChanged事件。
        /// </summary>
        public void SetColorByLayer()
        {
            isHandleSelectIndexChanged = false;

            // This relies on Items[0] being ByLayer and the list being non-empty. The comparison
            // is made before the selection changes.
            var isDifferent = ((KeyValuePair<string, Color>)Items[0]).Value != this.Color;

            this.SelectedIndex = 0;
            _color = ((KeyValuePair<string, Color>)SelectedItem).Value;

            if (isDifferent && ColorChanged != null)
            {
                ColorChanged(this, new EventArgs());
            }

            isHandleSelectIndexChanged = true;
        }
        /// <summary>
        /// 设置颜色为指定颜色，如果color已在ComboBox列表中，则选中该项，否则在列表最后(选择颜色前面)添加新Item，并选中。
        /// 该操作在“isAdd=false时”或“添加成功”时会触发过 ColorChanged事件。
        /// </summary>
        /// <param name="color">指定的颜色。</param>
        /// <param name="isAdd">如果指定的颜色color在列表中不存在时，是否添加进列表。</param>
        public void SetCurrentColor(Color color, bool isAdd)
        {
            foreach (var item in Items)
            {
                var currentColor = (KeyValuePair<string, Color>)item;
                // The first item whose colour is equal under Color's == is the one selected.
                if (currentColor.Value == color)
                {
                    isHandleSelectIndexChanged = false;

                    var isDifferent = this.Color != currentColor.Value;

                    _color = currentColor.Value;
                    SelectedItem = item;

                    if (isDifferent && ColorChanged != null)
                    {
                        ColorChanged(this, new EventArgs());
                    }
                    isHandleSelectIndexChanged = true;
                    return;
                }
            }
            if (isAdd == true)
            {
                // An added colour is named from its ARGB integer, so opaque red becomes
                // "颜色-65536".
                var currentColor = new KeyValuePair<string, Color>("颜色" + color.ToArgb().ToString(), color);
                Items.Insert(Items.Count - 1, currentColor); //插在倒数第2个位置（选择颜色前面）
                // If the guard flag is true here, this selection runs OnSelectedIndexChanged,
                // which already stores the colour and raises ColorChanged, and the check below
                // then finds no difference. If the flag is false, the check below raises the event
                // instead. Either way the event fires once.
                SelectedItem = currentColor;
                //以下为特殊情况，第一次没有相同的颜色会添加到 列表，并触发ColorChanged，然后调用此方法会执行，执行外部逻辑后，再次进入该方法
                //时已经有相同的颜色，走到这儿，不再需要添加进列表，但是此时选住Item时并没触发 ColorChanged，外部不再执行逻辑，数据没有得到更新，所
                //以这儿进行了处理，只是为了设置this.Color。
                var isDifferent = this.Color != currentColor.Value;
                _color = currentColor.Value;
                if (isDifferent && ColorChanged != null)
                {
                    ColorChanged(this, new EventArgs());
                }
            }
            else
                this.SelectedIndex = -1;
        }

        bool isHandleSelectIndexChanged = true;
        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            // A guarded or cleared selection returns here without reaching
            // base.OnSelectedIndexChanged.
            if ((isHandleSelectIndexChanged == false) || (this.SelectedIndex == -1))
                return;
            
            if (this.Text == "选择颜色")
            {
                isHandleSelectIndexChanged = false; //因为确定选择颜色弹出窗体的过程需要时间，这个过程中可能修改了其他Item，导致SelectedIndex又修改了，形成重复触发 ColorChanged 的问题。

                //为了防止 cdlColorDefine 选择颜色不成功时，界面不刷新，先恢复原值。
                this.SetCurrentColor(_color, false);

                // A cancelled dialog leaves only the reselection of the previous colour. OK
                // selects the picked colour, adding it if it is unlisted.
                if (cdlColorDefine.ShowDialog() == DialogResult.OK)
                {
                    SetCurrentColor(cdlColorDefine.Color, isAdd: true);
                }
                isHandleSelectIndexChanged = true;
            }
            else
            {
                // For an ordinary item, _color is updated and ColorChanged is raised only when the
                // colour differs.
                var kv = ((KeyValuePair<string, Color>)SelectedItem);
                var isDifferent = _color != kv.Value;
                _color = kv.Value;
                if (isDifferent && ColorChanged != null)
                {
                    ColorChanged(this, new EventArgs());
                }
            }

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
            if (e.Index < 0)
                return;
            var item = (KeyValuePair<string, Color>)Items[e.Index];

            SolidBrush brush = new SolidBrush(item.Value);
            Rectangle rect = e.Bounds;
            // After a 2 px inset, the swatch is the left 20 px and the text starts 22 px in. For
            // example, bounds (0,0,120,18) give swatch (2,2,20,14) and text at (24,0).
            rect.Inflate(-2, -2);
            Rectangle rect1 = new Rectangle(rect.Location, new Size(20, rect.Height));

            e.Graphics.FillRectangle(brush, rect1);

            e.Graphics.DrawRectangle(Pens.Black, rect1);

            e.Graphics.DrawString(item.Key, e.Font, Brushes.Black, rect.X + 22, rect.Y - 2);

            // A white swatch gets a black triangle over its lower-left half.
            if (item.Key == "白")
            {
                e.Graphics.FillPolygon(Brushes.Black, new Point[] { rect1.Location, new Point(rect1.Location.X, rect1.Location.Y + rect1.Height), new Point(rect1.Location.X + rect1.Width, rect1.Location.Y + rect1.Height) });
            }
            else if (item.Key == "选择颜色")
            {
                // The dialog entry's swatch is painted over with a horizontal white-to-black
                // gradient.
                LinearGradientBrush linBrush = new LinearGradientBrush(rect1, Color.White, Color.Black, 0.00f);

                e.Graphics.FillRectangle(linBrush, rect1);
            }
        }
    }
}
