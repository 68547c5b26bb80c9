using System.Drawing;
using System.Drawing.Drawing2D;

namespace RaldaZa.NetExtension.ControlEx
{
    /// <summary>
    /// Draws the hot zone as a shaded bar with one arrow in its middle that points the way the
    /// splitter collapses.
    /// </summary>
    public class cxMediaPlayer8Style : cxSimpleStyle
    {
        public cxMediaPlayer8Style(SplitterEx owner) : base(owner) { }

        public override Rectangle DrawHotZone(Graphics canvas, Rectangle rect, bool clicked)
        {
            Rectangle R = CalculateHotZoneRect(rect);
            if (R.Width <= 0 || R.Height <= 0)
                return R;

            LinearGradientMode mode = (SplitterDirection() == CxSplitterDirection.cxsdLeftToRight || SplitterDirection() == CxSplitterDirection.cxsdRightToLeft)
                ? LinearGradientMode.Horizontal : LinearGradientMode.Vertical;
            using (var brush = new LinearGradientBrush(R, clicked ? ShadowColor : SystemColors.Window, clicked ? SystemColors.Window : ShadowColor, mode))
                canvas.FillRectangle(brush, R);
            using (var pen = new Pen(ShadowColor))
                canvas.DrawRectangle(pen, R);

            Rectangle arrowRect = (mode == LinearGradientMode.Horizontal)
                ? new Rectangle(R.Left, R.Top + R.Height / 2 - 4, R.Width, 7)
                : new Rectangle(R.Left + R.Width / 2 - 4, R.Top, 7, R.Height);
            DrawHotZoneArrow(canvas, arrowRect, false, clicked, ArrowColor, ArrowHighlightColor, SplitterDirection());
            return R;
        }
    }
}
