// Stand-in for the DevExpress.Utils assembly (appearance, tool tips, menus, enums), which is not served here.
// Written from this program's callers: only what they name, no code of the library's maker. Appearance settings are
// kept and handed to the WinForms controls underneath where those have the same notion (colours, font, alignment).
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.Utils
{
    public enum HorzAlignment { Default, Near, Center, Far }
    public enum VertAlignment { Default, Top, Center, Bottom }
    public enum DefaultBoolean { True, False, Default }
    public enum WordWrap { Default, Wrap, NoWrap }
    public enum Trimming { Default, None, Character, Word, EllipsisCharacter, EllipsisWord, EllipsisPath }
    public enum HKeyPrefix { Default, None, Show, Hide }
    public enum GroupStyle { Default, Standard, Title, Light, Card, Inherited }
    public enum ToolTipAnchor { Default, Object, Cursor }
    public enum FormatType { None, Numeric, DateTime, Custom }
    public enum EditorShowMode { Default, MouseDown, MouseUp, Click, MouseDownFocused, DoubleClick }
    public enum Locations { Default, Top, Bottom, Left, Right }
    public enum ToolTipType { Default, Standard, SuperTip, Flyout }

    public partial class AppearanceOptions
    {
        internal AppearanceObject Owner;
        bool useBackColor, useForeColor, useFont, useTextOptions, useBorderColor, useImage;
        bool Set(ref bool f, bool v) { if (f != v) { f = v; Owner?.OnChanged(); } return v; }
        public bool UseBackColor { get => useBackColor; set => Set(ref useBackColor, value); }
        public bool UseForeColor { get => useForeColor; set => Set(ref useForeColor, value); }
        public bool UseFont { get => useFont; set => Set(ref useFont, value); }
        public bool UseTextOptions { get => useTextOptions; set => Set(ref useTextOptions, value); }
        public bool UseBorderColor { get => useBorderColor; set => Set(ref useBorderColor, value); }
        public bool UseImage { get => useImage; set => Set(ref useImage, value); }
    }

    public partial class TextOptions
    {
        internal AppearanceObject Owner;
        HorzAlignment h; VertAlignment v; WordWrap w; Trimming t; HKeyPrefix p;
        public HorzAlignment HAlignment { get => h; set { h = value; Owner?.OnChanged(); } }
        public VertAlignment VAlignment { get => v; set { v = value; Owner?.OnChanged(); } }
        public WordWrap WordWrap { get => w; set { w = value; Owner?.OnChanged(); } }
        public Trimming Trimming { get => t; set { t = value; Owner?.OnChanged(); } }
        public HKeyPrefix HotkeyPrefix { get => p; set { p = value; Owner?.OnChanged(); } }

        /// <summary>The WinForms alignment of a cell for these options.</summary>
        public DataGridViewContentAlignment ToContentAlignment()
        {
            int col = h == HorzAlignment.Center ? 1 : h == HorzAlignment.Far ? 2 : 0;
            int row = v == VertAlignment.Top ? 0 : v == VertAlignment.Bottom ? 2 : 1;
            return (DataGridViewContentAlignment)(1 << (row * 4 + col));
        }
        public StringFormat ToStringFormat()
        {
            var f = new StringFormat();
            f.Alignment = h == HorzAlignment.Center ? StringAlignment.Center : h == HorzAlignment.Far ? StringAlignment.Far : StringAlignment.Near;
            f.LineAlignment = v == VertAlignment.Top ? StringAlignment.Near : v == VertAlignment.Bottom ? StringAlignment.Far : StringAlignment.Center;
            if (w != WordWrap.Wrap) f.FormatFlags |= StringFormatFlags.NoWrap;
            f.Trimming = StringTrimming.EllipsisCharacter;
            return f;
        }
    }

    /// <summary>Colours, font and text layout of one visual element.</summary>
    public partial class AppearanceObject : IDisposable, ICloneable
    {
        Color backColor = Color.Empty, backColor2 = Color.Empty, foreColor = Color.Empty, borderColor = Color.Empty;
        Font font; Image image;
        int lockCount;

        public AppearanceObject()
        {
            Options = new AppearanceOptions { Owner = this };
            TextOptions = new TextOptions { Owner = this };
        }
        public AppearanceObject(string name) : this() { Name = name; }

        public string Name { get; set; }
        public event EventHandler Changed;
        internal protected void OnChanged() { if (lockCount == 0) Changed?.Invoke(this, EventArgs.Empty); }

        public AppearanceOptions Options { get; }
        public TextOptions TextOptions { get; }

        public Color BackColor { get => backColor; set { backColor = value; Options.UseBackColor = !value.IsEmpty; OnChanged(); } }
        public Color BackColor2 { get => backColor2; set { backColor2 = value; OnChanged(); } }
        public Color ForeColor { get => foreColor; set { foreColor = value; Options.UseForeColor = !value.IsEmpty; OnChanged(); } }
        public Color BorderColor { get => borderColor; set { borderColor = value; Options.UseBorderColor = !value.IsEmpty; OnChanged(); } }
        public Font Font { get => font; set { font = value; Options.UseFont = value != null; OnChanged(); } }
        public Image Image { get => image; set { image = value; Options.UseImage = value != null; OnChanged(); } }
        public System.Drawing.Drawing2D.LinearGradientMode GradientMode { get; set; }
        public FontStyle FontStyleDelta { get; set; }
        public float FontSizeDelta { get; set; }

        public void BeginUpdate() { lockCount++; }
        public void EndUpdate() { if (--lockCount == 0) OnChanged(); }
        public void CancelUpdate() { lockCount--; }

        public virtual void Assign(AppearanceObject source)
        {
            if (source == null) return;
            BeginUpdate();
            backColor = source.backColor; backColor2 = source.backColor2; foreColor = source.foreColor;
            borderColor = source.borderColor; font = source.font; image = source.image;
            Options.UseBackColor = source.Options.UseBackColor; Options.UseForeColor = source.Options.UseForeColor;
            Options.UseFont = source.Options.UseFont; Options.UseTextOptions = source.Options.UseTextOptions;
            Options.UseBorderColor = source.Options.UseBorderColor; Options.UseImage = source.Options.UseImage;
            TextOptions.HAlignment = source.TextOptions.HAlignment; TextOptions.VAlignment = source.TextOptions.VAlignment;
            TextOptions.WordWrap = source.TextOptions.WordWrap; TextOptions.Trimming = source.TextOptions.Trimming;
            EndUpdate();
        }
        public virtual void Reset()
        {
            BeginUpdate();
            backColor = backColor2 = foreColor = borderColor = Color.Empty; font = null; image = null;
            Options.UseBackColor = Options.UseForeColor = Options.UseFont = Options.UseTextOptions = Options.UseBorderColor = Options.UseImage = false;
            TextOptions.HAlignment = HorzAlignment.Default; TextOptions.VAlignment = VertAlignment.Default; TextOptions.WordWrap = WordWrap.Default;
            EndUpdate();
        }
        public object Clone() { var a = (AppearanceObject)Activator.CreateInstance(GetType()); a.Assign(this); return a; }
        public void Dispose() { }

        public Font GetFont() => font ?? Control.DefaultFont;
        public Color GetForeColor() => foreColor.IsEmpty ? SystemColors.ControlText : foreColor;
        public Color GetBackColor() => backColor;
        public StringFormat GetStringFormat() => TextOptions.ToStringFormat();

        // drawing helpers that custom-draw handlers call
        public void DrawString(Drawing.GraphicsCache cache, string text, Rectangle bounds) => DrawString(cache.Graphics, text, bounds);
        public void DrawString(Graphics g, string text, Rectangle bounds)
        {
            using (var b = new SolidBrush(GetForeColor())) using (var f = GetStringFormat())
                g.DrawString(text ?? "", GetFont(), b, bounds, f);
        }
        public void DrawString(Drawing.GraphicsCache cache, string text, Rectangle bounds, StringFormat format)
        {
            using (var b = new SolidBrush(GetForeColor())) cache.Graphics.DrawString(text ?? "", GetFont(), b, bounds, format);
        }
        public void FillRectangle(Drawing.GraphicsCache cache, Rectangle bounds) => DrawBackground(cache.Graphics, bounds);
        public void DrawBackground(Drawing.GraphicsCache cache, Rectangle bounds) => DrawBackground(cache.Graphics, bounds);
        public void DrawBackground(Graphics g, Rectangle bounds)
        {
            if (backColor.IsEmpty) return;
            using (var b = new SolidBrush(backColor)) g.FillRectangle(b, bounds);
        }
        public SizeF CalcTextSize(Graphics g, string text, int width) => g.MeasureString(text ?? "", GetFont(), width);
    }

    public partial class SerializableAppearanceObject : AppearanceObject
    {
        public SerializableAppearanceObject() { }
    }

    /// <summary>Appearance with a default; settings the callers make override it.</summary>
    public partial class AppearanceObjectEx : AppearanceObject { }

    public partial class AppearanceDefault
    {
        public AppearanceDefault() { }
        public AppearanceDefault(Color foreColor, Color backColor) { ForeColor = foreColor; BackColor = backColor; }
        public Color ForeColor { get; set; }
        public Color BackColor { get; set; }
    }

    public partial class FormatInfo
    {
        public FormatType FormatType { get; set; }
        public string FormatString { get; set; } = "";
        public IFormatProvider Format { get; set; }
        public string GetDisplayText(object value)
        {
            if (value == null || value is DBNull) return "";
            if (!string.IsNullOrEmpty(FormatString) && value is IFormattable f)
            {
                string s = FormatString.Contains("{") ? string.Format(Format, FormatString, value) : f.ToString(FormatString, Format);
                return s;
            }
            if (!string.IsNullOrEmpty(FormatString) && FormatString.Contains("{")) return string.Format(FormatString, value);
            return Convert.ToString(value);
        }
    }

    public partial class KeyShortcut
    {
        public static readonly KeyShortcut Empty = new KeyShortcut(Keys.None);
        public KeyShortcut() : this(Keys.None) { }
        public KeyShortcut(Keys key) { Key = key; }
        public Keys Key { get; }
        public bool IsExist => Key != Keys.None;
        public override string ToString() => Key == Keys.None ? "" : Key.ToString();
    }

    public partial class ImageOptions
    {
        public event EventHandler Changed;
        Image image, largeImage;
        public Image Image { get => image; set { image = value; Changed?.Invoke(this, EventArgs.Empty); } }
        public Image LargeImage { get => largeImage; set { largeImage = value; Changed?.Invoke(this, EventArgs.Empty); } }
        public int ImageIndex { get; set; } = -1;
        public object Images { get; set; }
        public object SvgImage { get; set; }
        public Size SvgImageSize { get; set; }
    }

    public partial class ToolTipItemImageOptions : ImageOptions { }

    public abstract partial class BaseToolTipItem
    {
        public int LeftIndent { get; set; }
        public abstract string GetText();
    }
    public partial class ToolTipItem : BaseToolTipItem
    {
        public string Text { get; set; } = "";
        public bool AllowHtmlText { get; set; }
        public Image Image { get => ImageOptions.Image; set => ImageOptions.Image = value; }
        public ToolTipItemImageOptions ImageOptions { get; } = new ToolTipItemImageOptions();
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public override string GetText() => Text;
    }
    public partial class ToolTipTitleItem : ToolTipItem { }
    public partial class ToolTipSeparatorItem : BaseToolTipItem { public override string GetText() => ""; }

    public partial class ToolTipItemCollection : System.Collections.ObjectModel.Collection<BaseToolTipItem>
    {
        public ToolTipItem Add(string text) { var i = new ToolTipItem { Text = text }; Add(i); return i; }
        public ToolTipTitleItem AddTitle(string text) { var i = new ToolTipTitleItem { Text = text }; Add(i); return i; }
        public void AddSeparator() => Add(new ToolTipSeparatorItem());
    }

    /// <summary>A tool tip of several items; shown as the plain text of its items, one a line.</summary>
    public partial class SuperToolTip
    {
        public ToolTipItemCollection Items { get; } = new ToolTipItemCollection();
        public bool AllowHtmlText { get; set; }
        public int MaxWidth { get; set; }
        public bool FixedTooltipWidth { get; set; }
        public string ToolTipText
        {
            get
            {
                var sb = new System.Text.StringBuilder();
                foreach (var i in Items) { var t = i.GetText(); if (t.Length > 0) { if (sb.Length > 0) sb.Append(Environment.NewLine); sb.Append(t); } }
                return sb.ToString();
            }
        }
        public bool IsEmpty => Items.Count == 0;
    }

    public partial class ToolTipControllerShowEventArgs : EventArgs
    {
        public string ToolTip { get; set; }
        public string Title { get; set; }
        public SuperToolTip SuperTip { get; set; }
        public object SelectedObject { get; set; }
        public Control SelectedControl { get; set; }
        /// <summary>Kept without effect: the tip is shown as plain text.</summary>
        public DefaultBoolean AllowHtmlText { get; set; }
    }

    public partial class ToolTipControllerGetActiveObjectInfoEventArgs : EventArgs
    {
        public ToolTipControllerGetActiveObjectInfoEventArgs(Control control, object selectedObject, Point controlMousePosition)
        { SelectedControl = control; SelectedObject = selectedObject; ControlMousePosition = controlMousePosition; }
        public Control SelectedControl { get; }
        public object SelectedObject { get; }
        public Point ControlMousePosition { get; }
        public ToolTipControlInfo Info { get; set; }
    }
    public delegate void ToolTipControllerGetActiveObjectInfoEventHandler(object sender, ToolTipControllerGetActiveObjectInfoEventArgs e);

    public partial class ToolTipControlInfo
    {
        public ToolTipControlInfo() { }
        public ToolTipControlInfo(object obj, string text) { Object = obj; Text = text; }
        public ToolTipControlInfo(object obj, string text, string title) { Object = obj; Text = text; Title = title; }
        public object Object { get; set; }
        public string Text { get; set; }
        public string Title { get; set; }
        public SuperToolTip SuperTip { get; set; }
    }

    /// <summary>Shows tool tips for the controls that use it, on a WinForms ToolTip.</summary>
    public partial class ToolTipController : Component
    {
        readonly ToolTip tip = new ToolTip();
        public ToolTipController() { }
        public ToolTipController(IContainer container) : this() { container?.Add(this); }
        public static ToolTipController DefaultController { get; } = new ToolTipController();
        public int InitialDelay { get => tip.InitialDelay; set => tip.InitialDelay = value; }
        public int AutoPopDelay { get => tip.AutoPopDelay; set => tip.AutoPopDelay = value; }
        public int ReshowDelay { get => tip.ReshowDelay; set => tip.ReshowDelay = value; }
        public bool Active { get => tip.Active; set => tip.Active = value; }
        public bool Rounded { get; set; }
        public bool ShowBeak { get; set; }
        public bool AllowHtmlText { get; set; }
        public ToolTipType ToolTipType { get; set; }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public AppearanceObject AppearanceTitle { get; } = new AppearanceObject();
        public event ToolTipControllerGetActiveObjectInfoEventHandler GetActiveObjectInfo;
        public event EventHandler<ToolTipControllerShowEventArgs> BeforeShow;

        public void SetToolTip(Control control, string text) => tip.SetToolTip(control, text);
        public ToolTipControllerShowEventArgs CreateShowArgs() => new ToolTipControllerShowEventArgs();
        public string GetToolTip(Control control) => tip.GetToolTip(control);
        public void ShowHint(string text, Control control, Point screenPoint)
        {
            if (control == null) return;
            tip.Show(text, control, control.PointToClient(screenPoint));
        }
        public void ShowHint(string text) { var c = Form.ActiveForm; if (c != null) tip.Show(text, c, c.PointToClient(Cursor.Position)); }
        public void ShowHint(ToolTipControlInfo info, Control control, Point screenPoint) => ShowHint(info?.Text ?? "", control, screenPoint);
        public void ShowHint(ToolTipControllerShowEventArgs args)
        {
            var c = args?.SelectedControl ?? Form.ActiveForm;
            if (c == null || args == null) return;
            BeforeShow?.Invoke(this, args);
            tip.ToolTipTitle = args.Title ?? "";
            tip.Show(args.ToolTip ?? args.SuperTip?.ToolTipText ?? "", c, c.PointToClient(Cursor.Position).X + 12, c.PointToClient(Cursor.Position).Y + 16);
        }
        public void HideHint() { foreach (Form f in Application.OpenForms) tip.Hide(f); }

        /// <summary>Asks the handlers of GetActiveObjectInfo for the tip of a point of a control, and shows it.</summary>
        internal protected void ShowFor(Control control, object obj, Point clientPoint)
        {
            var e = new ToolTipControllerGetActiveObjectInfoEventArgs(control, obj, clientPoint);
            GetActiveObjectInfo?.Invoke(this, e);
            if (e.Info == null) { tip.Hide(control); return; }
            var show = new ToolTipControllerShowEventArgs { ToolTip = e.Info.Text, Title = e.Info.Title, SelectedObject = obj, SelectedControl = control };
            BeforeShow?.Invoke(this, show);
            tip.ToolTipTitle = show.Title ?? "";
            tip.Show(show.ToolTip ?? e.Info.SuperTip?.ToolTipText ?? "", control, clientPoint.X + 12, clientPoint.Y + 16);
        }
        protected override void Dispose(bool disposing) { if (disposing) tip.Dispose(); base.Dispose(disposing); }
    }

    public partial class DXMouseEventArgs : MouseEventArgs
    {
        public DXMouseEventArgs(MouseButtons buttons, int clicks, int x, int y, int delta) : base(buttons, clicks, x, y, delta) { }
        public bool Handled { get; set; }
        public bool IsHMouseWheel { get; set; }
        public static DXMouseEventArgs GetMouseArgs(MouseEventArgs e) => e as DXMouseEventArgs ?? new DXMouseEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta);
        public static DXMouseEventArgs GetMouseArgs(Control control, EventArgs e)
        {
            if (e is MouseEventArgs m) return GetMouseArgs(m);
            var p = control != null ? control.PointToClient(Control.MousePosition) : Point.Empty;
            return new DXMouseEventArgs(Control.MouseButtons, 1, p.X, p.Y, 0);
        }
    }

    /// <summary>An image list that the designer fills; the images are kept in a WinForms ImageList.</summary>
    public partial class ImageCollection : Component
    {
        public ImageCollection() { }
        public ImageCollection(IContainer container) : this() { container?.Add(this); }
        public ImageList.ImageCollection Images => list.Images;
        readonly ImageList list = new ImageList { ColorDepth = ColorDepth.Depth32Bit };
        public Size ImageSize { get => list.ImageSize; set => list.ImageSize = value; }
        public object ImageStream { get => list.ImageStream; set { if (value is ImageListStreamer s) list.ImageStream = s; } }
        public Color TransparentColor { get => list.TransparentColor; set => list.TransparentColor = value; }
        public void AddImage(Image image) => list.Images.Add(image);
        public void AddImage(Image image, string name) => list.Images.Add(name, image);
        public ImageList ImageList => list;
    }
}

namespace DevExpress.Utils.Drawing
{
    public enum IndicatorKind { Header, Row, Band, Detail, RowFooter, Footer, Group }
    public enum HeaderPositionKind { Left, Center, Right, Special }
    public enum ObjectState { Normal = 0, Hot = 1, Pressed = 2, Disabled = 4, Selected = 8 }

    /// <summary>A Graphics with brushes and pens on hand, given to custom-draw handlers.</summary>
    public partial class GraphicsCache : IDisposable
    {
        public GraphicsCache(Graphics g) { Graphics = g; }
        public GraphicsCache(PaintEventArgs e) { Graphics = e.Graphics; }
        public Graphics Graphics { get; }
        public Brush GetSolidBrush(Color c) => new SolidBrush(c);
        public Pen GetPen(Color c) => new Pen(c);
        public Pen GetPen(Color c, int width) => new Pen(c, width);
        public void FillRectangle(Color c, Rectangle r) { using (var b = new SolidBrush(c)) Graphics.FillRectangle(b, r); }
        public void FillRectangle(Brush b, Rectangle r) => Graphics.FillRectangle(b, r);
        public void DrawRectangle(Pen p, Rectangle r) => Graphics.DrawRectangle(p, r);
        public void DrawString(string s, Font f, Brush b, Rectangle r, StringFormat sf) => Graphics.DrawString(s, f, b, r, sf);
        public void DrawImage(Image i, Rectangle r) => Graphics.DrawImage(i, r);
        public void DrawImage(Image i, Point p) => Graphics.DrawImage(i, p);
        public void DrawLine(Pen p, Point a, Point b) => Graphics.DrawLine(p, a, b);
        public void Dispose() { }
    }

    public partial class ObjectInfoArgs
    {
        public ObjectInfoArgs() { }
        public ObjectInfoArgs(GraphicsCache cache) { Cache = cache; }
        public GraphicsCache Cache { get; set; }
        public Graphics Graphics => Cache?.Graphics;
        public Rectangle Bounds { get; set; }
        public ObjectState State { get; set; }
    }

    /// <summary>Draws an element of a control for a custom-draw handler that asks for the default look.</summary>
    public partial class ObjectPainter
    {
        public virtual void DrawObject(ObjectInfoArgs e)
        {
            if (e?.Graphics == null) return;
            ControlPaint.DrawBorder(e.Graphics, e.Bounds, SystemColors.ControlDark, ButtonBorderStyle.Solid);
        }
    }
}
