// Stand-in for the CAD Import .NET library (namespace CADImport.ap): the fonts that 071's SGLines draws the texts and
// shapes of complex line types with (the names ShxFont.ebd and FontCatalog.eab are the ones 071 calls). A font here is
// an installed TrueType family, drawn through GDI+ outlines; .shx shape files are not read, so a .shx font name finds
// no font.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Text;

namespace CADImport.ap
{
    public partial class ShxFont
    {
        private readonly FontFamily family;
        private readonly FontStyle style;
        private const float Em = 100f;
        private readonly float capHeight = Em * 0.7f;

        internal ShxFont(string name, FontFamily family, FontStyle style)
        {
            Name = name;
            this.family = family;
            this.style = style;
            using (GraphicsPath h = new GraphicsPath())
            {
                h.AddString("H", family, (int)style, Em, new PointF(0, 0), StringFormat.GenericTypographic);
                if (h.PointCount > 0 && h.GetBounds().Height > 0) capHeight = h.GetBounds().Height;
            }
        }

        /// <summary>The font file name it stands for, as texts name it.</summary>
        internal string Name { get; private set; }

        /// <summary>
        /// Adds the glyph outlines of text to polylines, one polyline per outline, in glyph space (one unit = the
        /// height of a capital letter, baseline at y = 0) mapped through matrix.
        /// </summary>
        public void ebd(string text, CADMatrix matrix, CADCollection<CADCollection<DPoint>> polylines)
        {
            if (string.IsNullOrEmpty(text)) return;
            float ascent = Em * family.GetCellAscent(style) / family.GetEmHeight(style);
            using (GraphicsPath path = new GraphicsPath())
            {
                path.AddString(text, family, (int)style, Em, new PointF(0, 0), StringFormat.GenericTypographic);
                path.Flatten();
                if (path.PointCount == 0) return;
                PointF[] pts = path.PathPoints;
                byte[] types = path.PathTypes;
                CADCollection<DPoint> line = null;
                for (int i = 0; i < pts.Length; i++)
                {
                    DPoint p = new DPoint(pts[i].X / capHeight, (ascent - pts[i].Y) / capHeight, 0);
                    if (matrix != null) p = matrix.PtXMat(p);
                    if ((types[i] & 0x7) == 0 || line == null)
                    {
                        line = new CADCollection<DPoint>();
                        polylines.Add(line);
                    }
                    line.Add(p);
                    if ((types[i] & 0x80) != 0 && line.Count > 0) line.Add(line[0]);
                }
            }
        }
    }

    public partial class FontCatalog
    {
        public static readonly FontCatalog eab = new FontCatalog();

        private readonly Dictionary<string, ShxFont> fonts = new Dictionary<string, ShxFont>(StringComparer.OrdinalIgnoreCase);

        /// <summary>The installed family named like the font file (without its extension), or Nothing.</summary>
        public ShxFont this[string fontName, FontStyle style]
        {
            get
            {
                if (string.IsNullOrEmpty(fontName)) return null;
                string key = fontName + "|" + (int)style;
                ShxFont font;
                lock (fonts)
                {
                    if (fonts.TryGetValue(key, out font)) return font;
                    font = Find(fontName, style);
                    fonts[key] = font;
                }
                return font;
            }
        }

        private static ShxFont Find(string fontName, FontStyle style)
        {
            string ext = System.IO.Path.GetExtension(fontName);
            if (ext.Length == 0 || ext.Equals(".shx", StringComparison.OrdinalIgnoreCase)) return null;
            string family = System.IO.Path.GetFileNameWithoutExtension(fontName);
            try
            {
                using (InstalledFontCollection installed = new InstalledFontCollection())
                {
                    foreach (FontFamily f in installed.Families)
                    {
                        if (string.Equals(f.Name, family, StringComparison.OrdinalIgnoreCase) && f.IsStyleAvailable(style))
                        {
                            return new ShxFont(fontName, f, style);
                        }
                    }
                }
            }
            catch (Exception)
            {
                // no font system (GDI+) to ask: no font
            }
            return null;
        }
    }
}
