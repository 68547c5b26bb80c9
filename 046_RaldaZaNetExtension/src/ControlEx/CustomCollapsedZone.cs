/*
 * Works out and paints the clickable hot zone of a splitter: a band centered along the splitter
 * whose length is a percentage of the given bounds. The base class turns the bounds, the owner's
 * direction and SizePercent into one rectangle. The two styles override CalculateHotZoneRect to
 * also store sub-rectangles, and their DrawHotZone calls it first and then paints into those
 * stored rectangles, so each draw recalculates before it paints. cxXPTaskBarStyle paints two
 * staggered rows of 2x2 dots; cxSimpleStyle draws a frame, a dotted center line and two
 * arrowheads.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace RaldaZa.NetExtension.ControlEx
{
    /// <summary>
    /// Base style: computes the hot zone rectangle and paints nothing itself; subclasses add the
    /// painting.
    /// </summary>
    public class CxHotZoneStyle
    {

        // Instance fields
        private SplitterEx _Owner;
        /// <summary>
        /// Last result of CalculateHotZoneRect, kept so subclasses can derive their sub-rectangles
        /// from it.
        /// </summary>
        private Rectangle _HotZoneRect;
        private bool _Visible = true;
        /// <summary>
        /// Length of the hot zone as a percentage of the splitter's long side, kept within 0..100
        /// by the setter.
        /// </summary>
        private int _SizePercent = 30;

        // Construture
        public CxHotZoneStyle(SplitterEx owner)
        {
            _Owner = owner;
        }

        // Public property Visible
        public bool Visible
        {
            get
            {
                return _Visible;
            }
            set
            {
                _Visible = value;
            }
        }

        // Public property SizePercent
        public int SizePercent
        {
            get
            {
                return _SizePercent;
            }
            set
            {
                // Out-of-range values are clamped rather than rejected: -5 becomes 0 and 150
                // becomes 100.
                if (_SizePercent != value)
                {
                    if (value < 0)
                        _SizePercent = 0;
                    else if ((value >= 0) && (value <= 100))
                        _SizePercent = value;
                    else if (value > 100)
                        _SizePercent = 100;
                }
            }
        }

        // Public property Owner
        public SplitterEx Owner
        {
            get
            {
                return _Owner;
            }
        }

        // Protected property HotZoneRect
        protected Rectangle HotZoneRect
        {
            get
            {
                return _HotZoneRect;
            }
            set
            {
                _HotZoneRect = value;
            }
        }

        // Public Methods

        public virtual Rectangle CalculateHotZoneRect(Rectangle bounds)
        {
            // Works on a copy of bounds, so the caller's rectangle is left as it was.
            Rectangle rect = bounds;

            int newlength;
            int newoffset;
            // Left-to-right and right-to-left splitters get a band along the vertical axis; every
            // other direction falls to the horizontal layout.
            if ((SplitterDirection() == CxSplitterDirection.cxsdLeftToRight) || (SplitterDirection() == CxSplitterDirection.cxsdRightToLeft))
            {
                // The width becomes Left plus 7, so with bounds at Left 0 the band is 7 pixels
                // wide.
                rect.Width = rect.Left + 8 - 1;
                newlength = rect.Height * SizePercent / 100;
                // Centers the band along the height; the offset is measured from zero, not from
                // bounds.Top. Example: height 200 at 30 percent gives length 60 and offset 100 -
                // 30 = 70, so the result is (0, 70, 7, 60).
                newoffset = rect.Height / 2 - newlength / 2;
                _HotZoneRect = new Rectangle(rect.Left, newoffset, rect.Width, newlength);
            }
            else
            {
                // Horizontal layout: the height becomes Top plus 7, and the length is taken from
                // the width. Example: width 300 at 30 percent gives length 90, offset 150 - 45 =
                // 105, result (105, 0, 90, 7).
                rect.Height = rect.Top + 8 - 1;
                newlength = (rect.Right - rect.Left) * SizePercent / 100;
                newoffset = (rect.Right - rect.Left) / 2 - newlength / 2;
                _HotZoneRect = new Rectangle(newoffset, rect.Top, newlength, rect.Height);
            }
            return _HotZoneRect;
        }

        /// <summary>
        /// Asks the owner for its current direction on every call; without an owner it falls back
        /// to left-to-right, which picks the vertical band layout.
        /// </summary>
        public virtual CxSplitterDirection SplitterDirection()
        {
            if (_Owner != null)
                return _Owner.CalculateSplitterDirection();
            else
                return CxSplitterDirection.cxsdLeftToRight;
        }

        // The splitter paints through this method; each style overrides it.
        public virtual Rectangle DrawHotZone(Graphics canvas, Rectangle rect, bool clicked)
        {
            return CalculateHotZoneRect(rect);
        }

        // Class cxHotZoneStyle
    }

    /// <summary>
    /// Paints the hot zone as two staggered columns or rows of small two-tone dots.
    /// </summary>
    public class cxXPTaskBarStyle : CxHotZoneStyle
    {
        /// <summary>
        /// Dot areas filled by CalculateHotZoneRect and read by DrawHotZone right after it.
        /// </summary>
        private Rectangle _LTPointsRect;
        private Rectangle _RBPointsRect;

        private Color _LightColor = Color.White;
        private Color _ShadowColor = SystemColors.ButtonShadow;

        public cxXPTaskBarStyle(SplitterEx owner) : base(owner) { }

        public Color LightColor
        {
            get
            {
                return _LightColor;
            }
            set
            {
                _LightColor = value;

            }
        }
        public Color ShadowColor
        {
            get
            {
                return _ShadowColor;
            }
            set
            {
                _ShadowColor = value;

            }
        }

        public override Rectangle CalculateHotZoneRect(Rectangle bounds)
        {
            Rectangle rect = bounds;
            int newlength;
            int newoffset;
            switch (SplitterDirection())
            {
                case CxSplitterDirection.cxsdLeftToRight:
                case CxSplitterDirection.cxsdRightToLeft:
                    // Same band as the base class, then two dot areas inside it. Example: a band
                    // (0, 70, 7, 60) gives a first area (1, 70, 3, 60) and a second one at x 7/2 +
                    // 1 = 4 and y 72, so the second column sits 3 pixels right and 2 pixels lower.
                    rect.Width = rect.Left + 8 - 1;
                    newlength = (rect.Bottom - rect.Top) * SizePercent / 100;
                    newoffset = (rect.Bottom - rect.Top) / 2 - newlength / 2;
                    HotZoneRect = new Rectangle(rect.Left, newoffset, rect.Width, newlength);
                    _LTPointsRect = new Rectangle(HotZoneRect.Left + 1, HotZoneRect.Top, HotZoneRect.Width / 2, HotZoneRect.Height);
                    _RBPointsRect = new Rectangle(HotZoneRect.Right / 2 + 1, HotZoneRect.Top + 2, HotZoneRect.Width / 2, HotZoneRect.Height);
                    break;
                default:
                    // Horizontal case of the same split: a band (105, 0, 90, 7) gives rows (105,
                    // 1, 90, 3) and (107, 4, 92, 3).
                    rect.Height = rect.Top + 8 - 1;
                    newlength = (rect.Right - rect.Left) * SizePercent / 100;
                    newoffset = (rect.Right - rect.Left) / 2 - newlength / 2;
                    HotZoneRect = new Rectangle(newoffset, rect.Top, newlength, rect.Height);
                    _LTPointsRect = new Rectangle(HotZoneRect.Left, HotZoneRect.Top + 1, HotZoneRect.Width, HotZoneRect.Height / 2);
                    _RBPointsRect = new Rectangle(HotZoneRect.Left + 2, HotZoneRect.Height / 2 + 1, HotZoneRect.Width + 2, HotZoneRect.Height / 2);
                    break;
            }
            return HotZoneRect;
        }

        public override Rectangle DrawHotZone(Graphics canvas, Rectangle rect, bool clicked)
        {
            // Recalculating first refreshes both dot areas for the current bounds and direction
            // before they are painted.
            Rectangle R = CalculateHotZoneRect(rect);
            // The state is passed inverted: when not clicked AClicked is true, so PaintInnerDot is
            // used, and a click switches to PaintOuterDot. Dots are spaced 4 apart with no indent.
            DrawSplitterDots(canvas, _LTPointsRect, !clicked, true, _LightColor, _ShadowColor, SplitterDirection(), 4, 0);
            DrawSplitterDots(canvas, _RBPointsRect, !clicked, true, _LightColor, _ShadowColor, SplitterDirection(), 4, 0);
            return R;
        }

        public void DrawSplitterDots(Graphics ACanvas, Rectangle ARect, Boolean AClicked, Boolean AFromLeftTop, Color ALightColor, Color AShadowColor, CxSplitterDirection ASplitterDirection, Int32 ABetweenPoints, Int32 AIndent)
        {
            // With AFromLeftTop false nothing is painted.
            if (AFromLeftTop == true)
            {
                int Counter;
                int LastPainted;
                // Only the four named directions paint; the first pair walks down the area's left
                // edge, the second walks along its top edge.
                if ((ASplitterDirection == CxSplitterDirection.cxsdLeftToRight) || (ASplitterDirection == CxSplitterDirection.cxsdRightToLeft))
                {
                    LastPainted = ARect.Top + ABetweenPoints;
                    Counter = ARect.Top + ABetweenPoints;
                    // Counter steps by one pixel but a dot is painted only when it reaches
                    // LastPainted, which then moves on by ABetweenPoints + 2. Example: area top
                    // 70, bottom 130, spacing 4: dots at 74, 80, 86 and so on up to 122, since the
                    // loop stops after 126.
                    while (Counter <= ARect.Bottom - ABetweenPoints)
                    {
                        if (Counter == LastPainted)
                        {
                            if ((Counter + ABetweenPoints) <= ARect.Bottom)
                            {
                                if (AClicked == false)
                                    PaintOuterDot(ACanvas, ALightColor, AShadowColor, ARect.Left + AIndent, Counter);
                                else
                                    PaintInnerDot(ACanvas, ALightColor, AShadowColor, ARect.Left + AIndent, Counter);
                                // Advances the next dot position by the spacing plus the 2-pixel
                                // dot size.
                                LastPainted = LastPainted + ABetweenPoints + 2;
                            }
                        }
                        ++Counter;
                    }
                }
                else if ((ASplitterDirection == CxSplitterDirection.cxsdTopToBottom) || (ASplitterDirection == CxSplitterDirection.cxsdBottomToTop))
                {
                    LastPainted = ARect.Left + ABetweenPoints;
                    Counter = ARect.Left + ABetweenPoints;
                    while (Counter <= ARect.Right - ABetweenPoints)
                    {
                        if (Counter == LastPainted)
                        {
                            if ((Counter + ABetweenPoints) <= ARect.Right)
                            {
                                if (AClicked == false)
                                    PaintOuterDot(ACanvas, ALightColor, AShadowColor, Counter, ARect.Top + AIndent);
                                else
                                    PaintInnerDot(ACanvas, ALightColor, AShadowColor, Counter, ARect.Top + AIndent);
                                LastPainted = LastPainted + ABetweenPoints + 2;
                            }
                        }
                        ++Counter;
                    }
                }
            }
        }

        /// <summary>
        /// Light 2x2 square at (X, Y), then a shadow square one pixel down and right; the shadow is
        /// drawn second, so it covers the shared pixel and the light shows at the top-left.
        /// </summary>
        public void PaintOuterDot(Graphics ACanvas, Color ALightColor, Color AShadowColor, Int32 X, Int32 Y)
        {
            Brush LightBrush = new SolidBrush(ALightColor);
            ACanvas.FillRectangle(LightBrush, new Rectangle(X, Y, 2, 2));
            Brush shadowBrush = new SolidBrush(AShadowColor);
            ACanvas.FillRectangle(shadowBrush, new Rectangle(X + 1, Y + 1, 2, 2));
        }

        /// <summary>
        /// Reverse of PaintOuterDot: the light square is offset and the shadow square at (X, Y) is
        /// drawn over it, so the shadow shows at the top-left.
        /// </summary>
        public void PaintInnerDot(Graphics ACanvas, Color ALightColor, Color AShadowColor, Int32 X, Int32 Y)
        {
            Brush LightBrush = new SolidBrush(ALightColor);
            ACanvas.FillRectangle(LightBrush, new Rectangle(X + 1, Y + 1, 2, 2));
            Brush shadowBrush = new SolidBrush(AShadowColor);
            ACanvas.FillRectangle(shadowBrush, new Rectangle(X, Y, 2, 2));
        }
    }

    /// <summary>
    /// Draws the hot zone as a framed band with a dotted center line and an arrowhead near each
    /// end.
    /// </summary>
    public class cxSimpleStyle : CxHotZoneStyle
    {
        /// <summary>
        /// Arrow areas filled by CalculateHotZoneRect and read by DrawHotZone right after it.
        /// </summary>
        private Rectangle _LTArrowRect;
        private Rectangle _RBArrowRect;
        private Color _ArrowColor = SystemColors.WindowText;
        private Color _ArrowHighlightColor = SystemColors.Window;
        private Color _LightColor = SystemColors.ButtonShadow;
        private Color _ShadowColor = SystemColors.ButtonShadow;
        private Color _DotsColor = SystemColors.Highlight;
        private Color _DotsShadowColor = SystemColors.Window;

        public cxSimpleStyle(SplitterEx owner) : base(owner) { }

        public Color ArrowColor
        {
            get
            {
                return _ArrowColor;
            }
            set
            {
                _ArrowColor = value;

            }
        }
        public Color ArrowHighlightColor
        {
            get
            {
                return _ArrowHighlightColor;
            }
            set
            {
                _ArrowHighlightColor = value;
            }
        }
        public Color LightColor
        {
            get
            {
                return _LightColor;
            }
            set
            {
                _LightColor = value;
            }
        }
        public Color ShadowColor
        {
            get
            {
                return _ShadowColor;
            }
            set
            {
                _ShadowColor = value;
            }
        }
        public Color DotsColor
        {
            get
            {
                return _DotsColor;
            }
            set
            {
                _DotsColor = value;
            }
        }
        public Color DotsShadowColor
        {
            get
            {
                return _DotsShadowColor;
            }
            set
            {
                _DotsShadowColor = value;
            }
        }

        public override Rectangle CalculateHotZoneRect(Rectangle bounds)
        {
            // Starts from the base band and places a 7-pixel arrow area 5 pixels in from each end.
            Rectangle rect = base.CalculateHotZoneRect(bounds);
            switch (SplitterDirection())
            {
                case CxSplitterDirection.cxsdLeftToRight:
                case CxSplitterDirection.cxsdRightToLeft:

                    // Example: a band (0, 70, 7, 60) gives arrow areas (0, 75, 7, 7) and (0, 118,
                    // 7, 7); the second ends 5 pixels above the band's bottom at 130.
                    _LTArrowRect = new Rectangle(rect.Left, rect.Top + 5, rect.Width, 7);
                    _RBArrowRect = new Rectangle(rect.Left, rect.Bottom - 12, rect.Width, 7);
                    break;
                default:
                    _LTArrowRect = new Rectangle(rect.Left + 5, rect.Top, 7, rect.Height);
                    _RBArrowRect = new Rectangle(rect.Right - 12, rect.Top, 7, rect.Height);
                    break;
            }

            return rect;
        }

        public override Rectangle DrawHotZone(Graphics canvas, Rectangle rect, bool clicked)
        {
            Rectangle R = CalculateHotZoneRect(rect);
            // Background first, so the arrows are drawn over the frame and dots.
            DrawBackground(canvas, R, false, clicked);
            // Both arrows get the same direction, so they point the same way, and with
            // highlighting off they always use ArrowColor.
            DrawHotZoneArrow(canvas, _LTArrowRect, false, clicked, ArrowColor, ArrowHighlightColor, SplitterDirection());
            DrawHotZoneArrow(canvas, _RBArrowRect, false, clicked, ArrowColor, ArrowHighlightColor, SplitterDirection());
            return R;
        }
        public virtual void DrawBackground(Graphics canvas, Rectangle rect, bool highlighted, bool clicked)
        {
            int Counter; int CenterLine;
            Pen MPen;
            // One pen is reused; the frame uses ShadowColor and the dots recolor the same pen.
            MPen = new Pen(ShadowColor);
            // draw frame
            canvas.DrawRectangle(MPen, rect);
            // paint little points to show that something in the middle can be clicked
            switch (SplitterDirection())
            {
                case CxSplitterDirection.cxsdTopToBottom:
                case CxSplitterDirection.cxsdBottomToTop:
                    // Horizontal band: dots run along x on its middle row, starting 15 pixels in,
                    // one pair every 3 pixels.
                    CenterLine = rect.Top + rect.Height / 2;
                    // The <= bound gives (Width - 32) / 3 + 1 pairs: width 90 gives 20. Integer
                    // division truncates toward zero, so width 30 still draws one pair and width
                    // 20 draws none.
                    for (Counter = 0; Counter <= (rect.Width - 32) / 3; Counter++)
                    {
                        // Each pair is two pixels offset diagonally; clicking swaps which of the
                        // two colors is on top-left.
                        if (!clicked)
                        {
                            MPen.Color = DotsShadowColor;
                            canvas.DrawRectangle(MPen, rect.Left + 15 + Counter * 3, CenterLine, 1, 1);
                            MPen.Color = DotsColor;
                            canvas.DrawRectangle(MPen, rect.Left + 16 + Counter * 3, CenterLine + 1, 1, 1);
                        }
                        else
                        {
                            MPen.Color = DotsColor;
                            canvas.DrawRectangle(MPen, rect.Left + 15 + Counter * 3, CenterLine, 1, 1);
                            MPen.Color = DotsShadowColor;
                            canvas.DrawRectangle(MPen, rect.Left + 16 + Counter * 3, CenterLine + 1, 1, 1);
                        }
                    }
                    break;
                default:
                    // Vertical band: dots run down the middle column; here the bound is strict, so
                    // height 60 gives 28 / 3 = 9 pairs and height 32 gives none.
                    CenterLine = rect.Left + rect.Width / 2;
                    for (Counter = 0; Counter < (rect.Height - 32) / 3; Counter++)
                    {
                        if (!clicked)
                        {
                            MPen.Color = DotsShadowColor;
                            canvas.DrawRectangle(MPen, CenterLine, rect.Top + 15 + Counter * 3, 1, 1);
                            MPen.Color = DotsColor;
                            canvas.DrawRectangle(MPen, CenterLine + 1, rect.Top + 16 + Counter * 3, 1, 1);
                        }
                        else
                        {
                            MPen.Color = DotsColor;
                            canvas.DrawRectangle(MPen, CenterLine, rect.Top + 15 + Counter * 3, 1, 1);
                            MPen.Color = DotsShadowColor;
                            canvas.DrawRectangle(MPen, CenterLine + 1, rect.Top + 16 + Counter * 3, 1, 1);
                        }
                    }
                    break;
            }
        }

        public void DrawHotZoneArrow(Graphics ACanvas, Rectangle ARect, Boolean AHighlighted,
            Boolean AClicked, Color ArrowColor, Color ArrowHighlightColor, CxSplitterDirection ASplitterDirection)
        {
            Int32 yOffset; int xLength = 0;
            Color MyColor; int LengthDivider;
            // here i want to calculate whether the arrows should have highlighted color
            // ( AClicked means here clicked on resizer )
            if (AHighlighted == false || AClicked == true)
            {
                MyColor = ArrowColor;
            }
            else
                MyColor = ArrowHighlightColor;

            switch (ASplitterDirection)
            {
                case CxSplitterDirection.cxsdLeftToRight:
                case CxSplitterDirection.cxsdRightToLeft:
                    // The center of the arrow is half the even-rounded size plus one: a 7-pixel
                    // area rounds to 6 and puts the tip 4 pixels in.
                    LengthDivider = ARect.Height;
                    if (LengthDivider % 2 != 0)
                    {
                        LengthDivider = LengthDivider - 1;
                    }
                    xLength = (LengthDivider / 2) + 1;
                    break;
                default:
                    LengthDivider = ARect.Width;
                    if (LengthDivider % 2 != 0)
                    {
                        LengthDivider = LengthDivider - 1;
                    }
                    xLength = (LengthDivider / 2) + 1;
                    break;
            }
            switch (ASplitterDirection)
            {
                case CxSplitterDirection.cxsdLeftToRight:
                    // Four pairs of short dashed lines, mirrored around the center row; each step
                    // out moves them one pixel left, so the center row sits farthest right and the
                    // arrow points right. At i = 0 the line runs from Left + 4 to Left + 6; at i =
                    // 3 the start moves one pixel in, giving Left + 2 to Left + 3.
                    for (int i = 0; i <= 3; i++)
                    {
                        if (i == 3) yOffset = 1; else yOffset = 0;
                        DrawDashLine(ACanvas, MyColor, new Point(ARect.Left + 4 - i + yOffset, ARect.Top + xLength - i), new Point(ARect.Left + 6 - i, ARect.Top + xLength - i));
                        DrawDashLine(ACanvas, MyColor, new Point(ARect.Left + 4 - i + yOffset, ARect.Top + xLength + i), new Point(ARect.Left + 6 - i, ARect.Top + xLength + i));
                    }
                    break;
                case CxSplitterDirection.cxsdRightToLeft:
                    // Mirror of the left-to-right case: lines move right as they leave the center,
                    // so the arrow points left.
                    for (int i = 0; i <= 3; i++)
                    {
                        if (i == 3) yOffset = -1; else yOffset = 0;
                        DrawDashLine(ACanvas, MyColor, new Point(ARect.Left + 2 + i, ARect.Top + xLength - i), new Point(ARect.Left + 4 + i + yOffset, ARect.Top + xLength - i));
                        DrawDashLine(ACanvas, MyColor, new Point(ARect.Left + 2 + i, ARect.Top + xLength + i), new Point(ARect.Left + 4 + i + yOffset, ARect.Top + xLength + i));
                    }
                    break;
                case CxSplitterDirection.cxsdTopToBottom:
                    // Same shape turned vertical: rows become columns and the tip points down.
                    for (int i = 0; i <= 3; i++)
                    {
                        if (i == 3) yOffset = 1; else yOffset = 0;
                        DrawDashLine(ACanvas, MyColor, new Point(ARect.Left + xLength - i, ARect.Top + 4 - i + yOffset), new Point(ARect.Left + xLength - i, ARect.Top + 6 - i));
                        DrawDashLine(ACanvas, MyColor, new Point(ARect.Left + xLength + i, ARect.Top + 4 - i + yOffset), new Point(ARect.Left + xLength + i, ARect.Top + 6 - i));
                    }
                    break;
                case CxSplitterDirection.cxsdBottomToTop:
                    // Vertical mirror of the case above, with the tip pointing up.
                    for (int i = 0; i <= 3; i++)
                    {
                        if (i == 3) yOffset = -1; else yOffset = 0;
                        DrawDashLine(ACanvas, MyColor, new Point(ARect.Left + xLength - i, ARect.Top + 2 + i), new Point(ARect.Left + xLength - i, ARect.Top + 4 + i + yOffset));
                        DrawDashLine(ACanvas, MyColor, new Point(ARect.Left + xLength + i, ARect.Top + 2 + i), new Point(ARect.Left + xLength + i, ARect.Top + 4 + i + yOffset));
                    }
                    break;
            }
        }

        /// <summary>
        /// Solid 1-pixel line in the given color.
        /// </summary>
        public void DrawCanvasLine(Graphics ACanvas, Color AColor, Point AFromPoint, Point AToPoint)
        {
            Pen pen = new Pen(AColor, 1);
            ACanvas.DrawLine(pen, AFromPoint, AToPoint);
        }
        /// <summary>
        /// 1-pixel dashed line; the arrowheads are built from these.
        /// </summary>
        public void DrawDashLine(Graphics ACanvas, Color AColor, Point AFromPoint, Point AToPoint)
        {
            Pen pen = new Pen(AColor, 1);
            pen.DashStyle = DashStyle.Dash;
            ACanvas.DrawLine(pen, AFromPoint, AToPoint);
        }
        public void DrawSolidLine(Graphics ACanvas, Color AColor, Point AFromPoint, Point AToPoint)
        {
            Pen pen = new Pen(AColor, 1);
            pen.DashStyle = DashStyle.Solid;
            ACanvas.DrawLine(pen, AFromPoint, AToPoint);
        }
    }

}
