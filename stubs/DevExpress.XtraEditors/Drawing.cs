// Stand-in for the DevExpress.XtraEditors assembly: view info and painters of an editor, which callers use to draw
// an editor (a check box) on a surface of their own. Not served here; written from this program's callers.
using System;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.Utils.Drawing;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors.ViewInfo
{
    /// <summary>What an editor shows and where: its value, bounds and appearance.</summary>
    public partial class BaseEditViewInfo
    {
        public BaseEditViewInfo(RepositoryItem item) { Item = item; }
        public RepositoryItem Item { get; }
        public object EditValue { get; set; }
        public Rectangle Bounds { get; set; }
        public AppearanceObject PaintAppearance { get; } = new AppearanceObject();
        public void CalcViewInfo(Graphics g) { }
        public void CalcViewInfo(Graphics g, MouseButtons buttons, Point mousePosition, Rectangle bounds) { Bounds = bounds; }
    }
    public partial class CheckEditViewInfo : BaseEditViewInfo
    {
        public CheckEditViewInfo(RepositoryItemCheckEdit item) : base(item) { }
        public CheckState CheckState => ((RepositoryItemCheckEdit)Item).GetCheckState(EditValue);
    }
}

namespace DevExpress.XtraEditors.Drawing
{
    using DevExpress.XtraEditors.ViewInfo;

    public partial class ControlGraphicsInfoArgs
    {
        public ControlGraphicsInfoArgs(BaseEditViewInfo viewInfo, GraphicsCache cache, Rectangle bounds) { ViewInfo = viewInfo; Cache = cache; Bounds = bounds; }
        public BaseEditViewInfo ViewInfo { get; }
        public GraphicsCache Cache { get; }
        public Graphics Graphics => Cache.Graphics;
        public Rectangle Bounds { get; }
    }
    public partial class BaseEditPainter
    {
        public virtual void Draw(ControlGraphicsInfoArgs info) { }
    }
    /// <summary>Draws a check box (and its caption) for the value of a check editor's view info.</summary>
    public partial class CheckEditPainter : BaseEditPainter
    {
        public override void Draw(ControlGraphicsInfoArgs info)
        {
            var vi = info.ViewInfo as CheckEditViewInfo;
            if (vi == null || info.Graphics == null) return;
            var b = vi.Bounds.IsEmpty ? info.Bounds : vi.Bounds;
            var r = new Rectangle(b.X + 2, b.Y + (b.Height - 13) / 2, 13, 13);
            var s = vi.CheckState;
            ControlPaint.DrawCheckBox(info.Graphics, r, s == CheckState.Checked ? ButtonState.Checked | ButtonState.Flat : s == CheckState.Indeterminate ? ButtonState.Inactive | ButtonState.Flat : ButtonState.Flat);
            string caption = ((RepositoryItemCheckEdit)vi.Item).Caption;
            if (!string.IsNullOrEmpty(caption))
                TextRenderer.DrawText(info.Graphics, caption, vi.PaintAppearance.GetFont(), new Rectangle(r.Right + 3, b.Y, b.Right - r.Right - 3, b.Height), vi.PaintAppearance.GetForeColor(), TextFormatFlags.VerticalCenter);
        }
    }
}
