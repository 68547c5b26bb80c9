// Stand-in for the MxDraw CAD control's COM interop assembly (Interop.MxDrawXLib): how the stand-in draws a drawing
// with GDI+ — the view (drawing units to pixels) and each entity in its colour (by layer, by block or its own) on a
// black ground. The control (AxInterop.MxDrawXLib) paints with it, and so does its drawing to a JPEG file.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace MxDrawXLib
{
    internal sealed partial class MxDrawPainter
    {
        /// <summary>Pixels per drawing unit, and the drawing point at the view's lower left corner.</summary>
        public double Scale = 1, OriginX, OriginY;
        public int Width = 1, Height = 1;

        public PointF Map(double x, double y)
        {
            return new PointF((float)((x - OriginX) * Scale), (float)(Height - (y - OriginY) * Scale));
        }

        public MxDrawPoint Unmap(int px, int py) { return MxDrawPoint.Of(OriginX + px / Scale, OriginY + (Height - py) / Scale); }

        /// <summary>Shows the rectangle whole, centred, with a small margin.</summary>
        public void Fit(double x0, double y0, double x1, double y1)
        {
            double w = Math.Max(x1 - x0, 1e-6), h = Math.Max(y1 - y0, 1e-6);
            Scale = Math.Min(Width / (w * 1.05), Height / (h * 1.05));
            OriginX = (x0 + x1) / 2 - Width / 2.0 / Scale;
            OriginY = (y0 + y1) / 2 - Height / 2.0 / Scale;
        }

        /// <summary>The extents of the entities (False when there is nothing to show).</summary>
        public static bool Extents(IEnumerable<MxDrawEntity> ents, out double x0, out double y0, out double x1, out double y1)
        {
            x0 = y0 = double.MaxValue; x1 = y1 = double.MinValue;
            foreach (var e in ents)
            {
                if (e.Erased) continue;
                foreach (var line in e.Outline())
                    for (int i = 0; i + 1 < line.Length; i += 2)
                    {
                        x0 = Math.Min(x0, line[i]); x1 = Math.Max(x1, line[i]);
                        y0 = Math.Min(y0, line[i + 1]); y1 = Math.Max(y1, line[i + 1]);
                    }
            }
            return x0 <= x1;
        }

        public void Paint(Graphics g, MxDrawDatabase db, IEnumerable<MxDrawEntity> ents, ICollection<long> selected)
        {
            g.SmoothingMode = SmoothingMode.AntiAlias;
            foreach (var e in ents)
            {
                if (e.Erased || !Visible(db, e.layer)) continue;
                bool picked = selected != null && selected.Contains(e.Id);
                Draw(g, db, e, picked ? Color.FromArgb(255, 128, 0) : (Color?)null, picked);
            }
        }

        private static bool Visible(MxDrawDatabase db, string layer)
        {
            var rec = db == null ? null : db.Layers.Find(layer);
            return rec == null || !rec.LayerOff;
        }

        private static Color ColorOf(MxDrawDatabase db, MxDrawEntity e)
        {
            if (e.color.IsByLayer)
            {
                var rec = db == null ? null : db.Layers.Find(e.layer);
                return rec != null ? rec.Color.ToColor() : Color.White;
            }
            return e.color.ToColor();
        }

        /// <summary>Draws the entity in its colour, or in the given one (a picked entity, dashed).</summary>
        private void Draw(Graphics g, MxDrawDatabase db, MxDrawEntity e, Color? over, bool dashed)
        {
            if (e is MxDrawBlockReference || e is MxDrawDimension || e is MxDrawMText)
            {
                foreach (var p in e.Parts()) Draw(g, db, p, over, dashed);
                return;
            }
            Color c = over ?? ColorOf(db, e);
            var text = e as MxDrawText;
            if (text != null) { DrawText(g, text, c); return; }
            var hatch = e as MxDrawHatch;
            if (hatch != null)
            {
                using (var path = new GraphicsPath())
                using (var brush = new SolidBrush(Color.FromArgb(128, c)))
                {
                    foreach (var loop in hatch.Outline()) if (loop.Length >= 6) path.AddPolygon(Points(loop));
                    g.FillPath(brush, path);
                }
                return;
            }
            float width = 1;
            var pl = e as MxDrawPolyline;
            if (pl != null && pl.Vertices.Count > 0) width = (float)Math.Max(1, pl.Vertices[0].StartWidth * Scale);
            using (var pen = new Pen(c, width))
            {
                if (dashed) pen.DashStyle = DashStyle.Dash;
                foreach (var line in e.Outline()) if (line.Length >= 4) g.DrawLines(pen, Points(line));
            }
        }

        private void DrawText(Graphics g, MxDrawText t, Color c)
        {
            float px = (float)(t.Height * Scale);
            if (px < 3 || px > 2000) return;
            double dx, dy;
            var anchor = t.Anchor(out dx, out dy);
            var p = Map(anchor.x, anchor.y);
            var state = g.Save();
            g.TranslateTransform(p.X, p.Y);
            g.RotateTransform((float)(-t.Rotation * 180 / Math.PI));
            g.ScaleTransform((float)(t.WidthFactor > 0 ? t.WidthFactor : 1), 1);
            using (var font = new Font(FontFamily.GenericSansSerif, px, GraphicsUnit.Pixel))
            using (var brush = new SolidBrush(c))
                g.DrawString(t.TextString ?? "", font, brush, (float)(dx * Scale), (float)(-dy * Scale) - px * 1.15f);
            g.Restore(state);
        }

        private PointF[] Points(double[] line)
        {
            var pts = new PointF[line.Length / 2];
            for (int i = 0; i < pts.Length; i++) pts[i] = Map(line[2 * i], line[2 * i + 1]);
            return pts;
        }
    }
}
