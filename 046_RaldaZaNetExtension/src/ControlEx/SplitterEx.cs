/*
 * Provides a Splitter that collapses and reopens a sibling control when its hot zone is clicked,
 * while dragging anywhere still resizes as usual. The HotZoneStyle setter builds the hot-zone
 * object, which draws itself, computes its rectangle and holds SizePercent. The sibling is looked
 * up by name in Parent.Controls through AssociatedControl. A left press inside the hot zone saves
 * the sibling's size and clears the drag flag, and OnSplitterMoving sets that flag. A release
 * inside the hot zone with no move in between toggles the sibling between zero and its saved size.
 * State records whether the sibling is open or closed; toggles and finished drags update it, and
 * CalculateSplitterDirection reads it.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace RaldaZa.NetExtension.ControlEx
{
    /// <summary>
    /// 扩展的 Splitter，提供了类似于Outlook等分隔条的效果。
    /// </summary>
    public sealed class SplitterEx : System.Windows.Forms.Splitter
    {
        #region Constructor
        /// <summary>
        /// 构造函数。
        /// </summary>
        public SplitterEx()
        {
            // The arrow cursor stays until OnMouseMove switches to a split cursor outside the hot
            // zone. MinSize 0 lets dragging shrink the sibling to zero, which OnSplitterMoved
            // treats as closed.
            this.Cursor = System.Windows.Forms.Cursors.Default;
            MinSize = 0;
            State = CxSplitterState.ssOpened;
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// 提示框样式。
        /// </summary>

        public CxSplitterHotZoneStyle HotZoneStyle
        {
            get => _HotZoneStyle;
            set
            {
                _HotZoneStyle = value;
                // Every assignment replaces HotZone with a new instance, so a SizePercent set
                // earlier on the old instance is lost. A style value with no case in the switch
                // keeps the old instance.
                CreateHotZone();
            }
        }

        /// <summary>
        /// 提示框实例。
        /// </summary>
        public CxHotZoneStyle HotZone { get; set; }

        /// <summary>
        /// 指示该分隔条控件和哪一个面板/控件相关联（也就是说，哪个控件会随着此控件的拖动而改变其大小）。
        /// </summary>
        public string AssociatedControl { get; set; }

        /// <summary>
        /// 指示和该分隔条相关联的面板/控件的“(长度 / 该控件所在父容器的长度 )”的百分数。
        /// </summary>
        public int SizePercent
        {
            get
            {
                // With no hot zone this reads 0, and the setter does nothing.
                int res = 0;
                if (HotZone != null)
                    res = HotZone.SizePercent;
                return res;
            }
            set
            {
                if (HotZone != null)
                    HotZone.SizePercent = value;
            }
        }
        #endregion

        #region Private Properties
        /// <summary>
        /// 与该控件相关联的面板/控件的实例。
        /// </summary>
        System.Windows.Forms.Control Control
        {
            get
            {
                System.Windows.Forms.Control _Control = null;
                // The sibling is found by its Name key, and the result is null when the name is
                // empty or no sibling has it. Once AssociatedControl is set, this reads Parent, so
                // the splitter must be inside a container.
                if (!string.IsNullOrEmpty(AssociatedControl))
                {
                    _Control = this.Parent.Controls[AssociatedControl];
                }
                return _Control;
            }
        }
        /// <summary>
        /// 指示当前控件的状态。
        /// </summary>
        CxSplitterState State { get; set; }

        /// <summary>
        /// 分割条折叠时，相关控件保存的大小，以便于重新打开时将相关控件还原到此大小。
        /// </summary>
        Size SavedControlSize { get; set; }

        /// <summary>
        /// 与当前Splitter关联的控件的 Size.Width 和 Size.Height 默认最小值。
        /// </summary>
        public Size DefaultMinSize { get; set; }
        #endregion

        #region Public Methods
        /// <summary>
        /// 设置 SplitterEx 当前的状态。
        /// </summary>
        public CxSplitterState CurrentState
        {
            // This is a write-only way to set State from outside, and CalculateSplitterDirection
            // reads that state.
            set { State = value; }
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// 按照提示框样式 CxSplitterHotZoneStyle 创建相应类型的提示框。
        /// </summary>
        void CreateHotZone()
        {
            // The object created here decides how the hot zone is drawn and where it sits. None
            // leaves no hot zone, so painting and hit tests are skipped.
            switch (_HotZoneStyle)
            {
                case CxSplitterHotZoneStyle.None:
                    HotZone = null;
                    break;
                case CxSplitterHotZoneStyle.XPTaskBar:
                    HotZone = new cxXPTaskBarStyle(this);
                    break;
                case CxSplitterHotZoneStyle.Simple:
                    HotZone = new cxSimpleStyle(this);
                    break;
                case CxSplitterHotZoneStyle.MediaPlayer8:
                    HotZone = new cxMediaPlayer8Style(this);
                    break;
            }
        }
        #endregion

        #region Override Methods
        /// <summary>
        /// 绘制事件。
        /// </summary>
        protected override void OnPaint(System.Windows.Forms.PaintEventArgs e)
        {
            // Only the hot zone is painted, and only when one exists and its Visible is true.
            if (HotZone != null)
                if (HotZone.Visible)
                    DrawHotZone(e.Graphics, e.ClipRectangle);
        }

        /// <summary>
        /// 处理尺寸改变事件。
        /// </summary>
        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            // The hot-zone rectangle is derived from ClientRectangle, so it is repainted at once
            // for the new size.
            Refresh();
        }

        /// <summary>
        /// 绘制提示框。
        /// </summary>
        void DrawHotZone(System.Drawing.Graphics canvas, Rectangle rect)
        {
            if (HotZone != null)
                HotZone.DrawHotZone(canvas, rect, (_MouseClicked && _MouseInHotZone));
        }

        /// <summary>
        /// 计算出自适应的滑动方向。
        /// </summary>
        public CxSplitterDirection CalculateSplitterDirection()
        {
            // Docks other than the four edges keep this default.
            CxSplitterDirection _SplitterDirection = CxSplitterDirection.cxsdLeftToRight;
            switch (Dock)
            {
                case System.Windows.Forms.DockStyle.Left:
                    // On each dock the opened and closed states give opposite directions. For
                    // example, Left and opened gives cxsdRightToLeft, while Left and closed gives
                    // cxsdLeftToRight.
                    if (State == CxSplitterState.ssOpened)
                        _SplitterDirection = CxSplitterDirection.cxsdRightToLeft;
                    else
                        _SplitterDirection = CxSplitterDirection.cxsdLeftToRight;
                    break;
                case System.Windows.Forms.DockStyle.Right:
                    if (State == CxSplitterState.ssOpened)
                        _SplitterDirection = CxSplitterDirection.cxsdLeftToRight;
                    else
                        _SplitterDirection = CxSplitterDirection.cxsdRightToLeft;
                    break;
                case System.Windows.Forms.DockStyle.Top:
                    if (State == CxSplitterState.ssOpened)
                        _SplitterDirection = CxSplitterDirection.cxsdBottomToTop;
                    else
                        _SplitterDirection = CxSplitterDirection.cxsdTopToBottom;
                    break;
                case System.Windows.Forms.DockStyle.Bottom:
                    if (State == CxSplitterState.ssOpened)
                        _SplitterDirection = CxSplitterDirection.cxsdTopToBottom;
                    else
                        _SplitterDirection = CxSplitterDirection.cxsdBottomToTop;
                    break;

            }

            return _SplitterDirection;
        }

        /// <summary>
        /// 鼠标按下事件。
        /// </summary>
        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (e.Button == MouseButtons.Left)
            {
                // The button flag is set before the hit test, so the Invalidate below repaints the
                // hot zone as pressed.
                _MouseClicked = true;
                UpdateMouseStates(e.X, e.Y);
                if (_MouseInHotZone)
                {
                    // The drag flag is reset here, and OnSplitterMoving sets it again if the base
                    // class starts moving the splitter. That lets OnMouseUp tell a click from a
                    // drag.
                    _IsHotZoneDragged = false;
                    this.Invalidate();

                    // Store control size for restore if the splitter is used as
                    // a collapsing/expanding control
                    if (Control != null)
                    {
                        if (this.Dock == System.Windows.Forms.DockStyle.Left ||
                            this.Dock == System.Windows.Forms.DockStyle.Right)
                        {
                            // Only a nonzero size is saved, so pressing while the sibling is
                            // collapsed keeps the size from before the collapse. The whole Size is
                            // stored, but only Width is used for left and right docks.
                            if (Control.Width > 0)
                                this.SavedControlSize = Control.Size;
                        }
                        else if (this.Dock == System.Windows.Forms.DockStyle.Top ||
                            this.Dock == System.Windows.Forms.DockStyle.Bottom)
                        {
                            if (Control.Height > 0)
                                this.SavedControlSize = Control.Size;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// 鼠标移动事件。
        /// </summary>
        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            UpdateMouseStates(e.X, e.Y);

            // Inside the hot zone the arrow cursor marks a clickable area. Outside it, the split
            // cursor is assigned only when the cursor is still the arrow.
            if (_MouseInHotZone)
                this.Cursor = System.Windows.Forms.Cursors.Default;
            else
            {
                if (this.Cursor == System.Windows.Forms.Cursors.Default)
                {
                    // Top and bottom docks use the horizontal-bar cursor, and left and right docks
                    // use the vertical one.
                    if (this.Dock == System.Windows.Forms.DockStyle.Bottom ||
                        this.Dock == System.Windows.Forms.DockStyle.Top)
                        this.Cursor = Cursors.HSplit;
                    else
                        this.Cursor = Cursors.VSplit;
                }
            }
        }

        /// <summary>
        /// 鼠标抬起事件。
        /// </summary>
        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (e.Button == MouseButtons.Left)
            {
                // The flag is cleared before the hit test so that the Refresh below draws the hot
                // zone unpressed.
                _MouseClicked = false;
                UpdateMouseStates(e.X, e.Y);

                // A toggle happens only when the release is inside the hot zone and no splitter
                // move was reported since the last press inside it.
                if ((Control != null) && _MouseInHotZone && (!_IsHotZoneDragged))
                {
                    if (this.Dock == System.Windows.Forms.DockStyle.Left ||
                        this.Dock == System.Windows.Forms.DockStyle.Right)
                    {
                        if (Control.Width > 0)
                        {
                            // Collapsing sets the sibling's width to 0 and marks the splitter
                            // closed.
                            Control.Width = 0;
                            State = CxSplitterState.ssClosed;
                        }
                        else
                        {
                            // Reopening uses the saved width if it is above 25, otherwise
                            // DefaultMinSize.Width if that is positive, otherwise 25. For example,
                            // a saved width of 180 restores 180, while a saved width of 20 with no
                            // default gives 25.
                            if (SavedControlSize.Width > 25)
                                Control.Width = SavedControlSize.Width;
                            else
                            {
                                if (DefaultMinSize.Width > 0)
                                    Control.Width = DefaultMinSize.Width;
                                else
                                    Control.Width = 25;
                            }

                            State = CxSplitterState.ssOpened;
                        }
                    }
                    else if (this.Dock == System.Windows.Forms.DockStyle.Top ||
                        this.Dock == System.Windows.Forms.DockStyle.Bottom)
                    {
                        if (Control.Height > 0)
                        {
                            Control.Height = 0;
                            State = CxSplitterState.ssClosed;
                        }
                        else
                        {
                            // The same rule as for width applies: saved height above 25, then a
                            // positive DefaultMinSize.Height, then 25.
                            if (SavedControlSize.Height > 25)
                                Control.Height = SavedControlSize.Height;
                            else
                            {
                                if (DefaultMinSize.Height > 0)
                                    Control.Height = DefaultMinSize.Height;
                                else
                                    Control.Height = 25;
                            }

                            State = CxSplitterState.ssOpened;
                        }
                    }
                }

                // Every left-button release repaints, whether or not a toggle happened.
                this.Refresh();
            }
        }

        /// <summary>
        /// 鼠标离开事件。
        /// </summary>
        protected override void OnMouseLeave(EventArgs e)
        {
            // Clearing the flag and the cursor here means the next move outside the hot zone sets
            // the split cursor again.
            _MouseInHotZone = false;
            this.Cursor = System.Windows.Forms.Cursors.Default;
        }
        #endregion

        #region Variables

        /// <summary>
        /// 分隔条默认尺寸。
        /// </summary>

        public const int SplitterDefaultSize = 8;

        /// <summary>
        /// 指示鼠标是否按下。
        /// </summary>
        bool _MouseClicked = false;

        /// <summary>
        /// 指示光标是否在提示框内。
        /// </summary>
        bool _MouseInHotZone = false;

        /// <summary>
        /// 指示是否提示框已被拖动。
        /// </summary>
        bool _IsHotZoneDragged = false;

        /// <summary>
        /// 分割条的展示样式。
        /// </summary>
        CxSplitterHotZoneStyle _HotZoneStyle;

        #endregion

        /// <summary>
        /// 更新鼠标状态。
        /// </summary>
        void UpdateMouseStates(int x, int y)
        {
            if (IsPointInHotZone(x, y))
                _MouseInHotZone = true;
            else
                _MouseInHotZone = false;
        }

        /// <summary>
        /// 判断点是否在提示框内。
        /// </summary>
        public bool IsPointInHotZone(int x, int y)
        {
            if (HotZone != null)
            {
                // The hot zone computes its rectangle from the current client area. All four edges
                // are inclusive, so rect (10,0,20,8) accepts x from 10 to 30 and y from 0 to 8.
                Rectangle _HotZoneRect = HotZone.CalculateHotZoneRect(this.ClientRectangle);
                return ((x >= _HotZoneRect.Left) && (x <= _HotZoneRect.Right) && (y >= _HotZoneRect.Top) && (y <= _HotZoneRect.Bottom));
            }
            else
                return false;
        }

        /// <summary>
        /// 分割条移动时。
        /// </summary>
        protected override void OnSplitterMoving(SplitterEventArgs sevent)
        {
            base.OnSplitterMoving(sevent);
            // The flag is set on every move notification and stays set until the next press inside
            // the hot zone.
            _IsHotZoneDragged = true;
        }

        /// <summary>
        /// 分割条移动完成后，重置状态。
        /// </summary>
        protected override void OnSplitterMoved(SplitterEventArgs sevent)
        {
            base.OnSplitterMoved(sevent);
            switch (Dock)
            {
                case DockStyle.Left:
                    // A left-docked splitter counts as closed when it ends at position 0, and any
                    // other position counts as opened.
                    if (sevent.SplitX == 0) State = CxSplitterState.ssClosed; else State = CxSplitterState.ssOpened;
                    break;
                case DockStyle.Right:
                    // A right-docked splitter is closed when it is pushed to the parent's right
                    // edge. For example, a parent 800 wide with an 8 px splitter is closed at
                    // SplitX 792.
                    if (sevent.SplitX == Parent.ClientRectangle.Width - Width) State = CxSplitterState.ssClosed; else State = CxSplitterState.ssOpened;
                    break;
                case DockStyle.Top:
                    if (sevent.SplitY == 0) State = CxSplitterState.ssClosed; else State = CxSplitterState.ssOpened;
                    break;
                case DockStyle.Bottom:
                    // A bottom-docked splitter is closed when SplitY equals the parent's height
                    // minus the splitter's height.
                    if (sevent.SplitY == Parent.ClientRectangle.Height - Height)
                        State = CxSplitterState.ssClosed;
                    else
                        State = CxSplitterState.ssOpened;
                    break;
            }
        }
    }
}
