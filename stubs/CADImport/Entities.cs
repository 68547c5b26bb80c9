// Stand-in for the CAD Import .NET library (namespace CADImport): the drawing entities that the callers in 015/024
// iterate (lines, arcs, circles, polylines, texts, multiline texts, attributes, block inserts, blocks, proxies) and
// that 071's SGLines builds. Written from those callers. Each entity's Box is worked out when the converter loads it:
// for texts from an estimate of the glyph widths (no font is measured: a wide, CJK glyph counts as wide as the text
// is high, any other as 0.7 of it). Points are kept as the file gives them (object coordinates are not turned into
// world ones).
using System;
using System.Drawing;
using System.Text;
using System.Text.RegularExpressions;

namespace CADImport
{
    public enum EntityType
    {
        ctLine,
        ctArc,
        ctCircle,
        ctPolyline,
        ctLWPolyline,
        ctVertex,
        ctText,
        ctShape,
        ctMText,
        ctAttdef,
        ctAttrib,
        ctInsert,
        ctBlock,
        ctProxy,
        // the names that an older set of callers (015) uses for the same kinds
        Text = ctText,
        MText = ctMText,
        Attdef = ctAttdef,
        Attrib = ctAttrib,
        Proxy = ctProxy
    }

    public abstract partial class CADEntity
    {
        private CADCollection<CADEntity> entities;
        internal DRect box = DRect.BadRect;
        internal int Color = 256;                       // DXF 62: 256 = by layer
        internal string LineTypeName;                   // DXF 6, null = by layer
        internal bool PaperSpace;                       // DXF 67
        internal DPoint Extrusion = new DPoint(0, 0, 1); // DXF 210

        public CADLayer Layer { get; set; }

        public abstract EntityType EntType { get; }

        /// <summary>The entities this one holds: a block's content, an insert's attributes, a polyline's vertices.</summary>
        public CADCollection<CADEntity> Entities
        {
            get { return entities ?? (entities = new CADCollection<CADEntity>()); }
        }

        internal bool HasEntities { get { return entities != null && entities.Count > 0; } }

        /// <summary>Extents in drawing units; BadRect until the converter has loaded the entity.</summary>
        public DRect Box
        {
            get { return box; }
        }

        internal virtual void Loaded(CADConverter converter)
        {
            DRect r = DRect.BadRect;
            if (entities != null)
            {
                foreach (CADEntity e in entities)
                {
                    if (converter != null) converter.Loads(e);
                    r.Expand(e.Box);
                }
            }
            AddExtents(ref r);
            box = r;
        }

        internal virtual void AddExtents(ref DRect r)
        {
        }

        /// <summary>Adds the points of the arc about center from start to end degrees, counter-clockwise.</summary>
        internal static void AddArc(ref DRect r, DPoint center, double radius, double start, double end)
        {
            start = Normalize(start);
            end = Normalize(end);
            if (end <= start) end += 360.0;
            r.Expand(PointOn(center, radius, start));
            r.Expand(PointOn(center, radius, end));
            for (double a = Math.Ceiling(start / 90.0) * 90.0; a < end; a += 90.0)
            {
                r.Expand(PointOn(center, radius, a));
            }
        }

        internal static DPoint PointOn(DPoint center, double radius, double degrees)
        {
            double a = degrees * Math.PI / 180.0;
            return new DPoint(center.X + radius * Math.Cos(a), center.Y + radius * Math.Sin(a), center.Z);
        }

        internal static double Normalize(double degrees)
        {
            degrees %= 360.0;
            return degrees < 0 ? degrees + 360.0 : degrees;
        }
    }

    /// <summary>An entity drawn with a pen: it may have a thickness along Z (DXF 39).</summary>
    public abstract partial class CADPenLine : CADEntity
    {
        public double ZThick { get; set; }
    }

    public partial class CADLine : CADPenLine
    {
        internal DPoint Point { get; set; }
        internal DPoint Point1 { get; set; }
        public override EntityType EntType { get { return EntityType.ctLine; } }

        internal override void AddExtents(ref DRect r)
        {
            r.Expand(Point);
            r.Expand(Point1);
        }
    }

    public partial class CADCircle : CADPenLine
    {
        internal DPoint Point { get; set; }
        internal double Radius { get; set; }
        public override EntityType EntType { get { return EntityType.ctCircle; } }

        internal override void AddExtents(ref DRect r)
        {
            r.Expand(new DPoint(Point.X - Radius, Point.Y - Radius, Point.Z));
            r.Expand(new DPoint(Point.X + Radius, Point.Y + Radius, Point.Z));
        }
    }

    /// <summary>An arc, counter-clockwise from StartAngle to EndAngle (degrees).</summary>
    public partial class CADArc : CADCircle
    {
        internal double StartAngle { get; set; }
        internal double EndAngle { get; set; }
        public override EntityType EntType { get { return EntityType.ctArc; } }

        internal override void AddExtents(ref DRect r)
        {
            AddArc(ref r, Point, Radius, StartAngle, EndAngle);
        }
    }

    public partial class CADVertex : CADEntity
    {
        internal DPoint Point { get; set; }
        /// <summary>Tangent of a quarter of the included angle of the arc to the next vertex (0 = straight).</summary>
        internal double Bulge { get; set; }
        public override EntityType EntType { get { return EntityType.ctVertex; } }

        internal override void AddExtents(ref DRect r)
        {
            r.Expand(Point);
        }
    }

    /// <summary>A polyline (DXF POLYLINE); its vertices are its Entities (CADVertex).</summary>
    public partial class CADPolyLine : CADPenLine
    {
        internal int Flags;      // DXF 70: 1 closed, 8 3D polyline
        internal double Elevation;

        internal bool Closed
        {
            get { return (Flags & 1) != 0; }
        }

        public override EntityType EntType { get { return EntityType.ctPolyline; } }

        internal override void AddExtents(ref DRect r)
        {
            int n = Entities.Count;
            for (int i = 0; i < n; i++)
            {
                CADVertex v = Entities[i] as CADVertex;
                if (v == null) continue;
                r.Expand(v.Point);
                if (v.Bulge == 0.0 || (i == n - 1 && !Closed)) continue;
                CADVertex w = Entities[(i + 1) % n] as CADVertex;
                if (w == null) continue;
                AddBulge(ref r, v.Point, w.Point, v.Bulge);
            }
        }

        private static void AddBulge(ref DRect r, DPoint p1, DPoint p2, double b)
        {
            double dx = p2.X - p1.X, dy = p2.Y - p1.Y;
            double d = Math.Sqrt(dx * dx + dy * dy);
            if (d == 0.0) return;
            double k = (1 - b * b) / (4 * b);   // centre offset from the chord's middle, in chord lengths, to the left
            DPoint c = new DPoint((p1.X + p2.X) / 2 - dy * k, (p1.Y + p2.Y) / 2 + dx * k, p1.Z);
            double radius = d * (1 + b * b) / (4 * Math.Abs(b));
            double a1 = Math.Atan2(p1.Y - c.Y, p1.X - c.X) * 180.0 / Math.PI;
            double a2 = Math.Atan2(p2.Y - c.Y, p2.X - c.X) * 180.0 / Math.PI;
            if (b > 0) AddArc(ref r, c, radius, a1, a2);
            else AddArc(ref r, c, radius, a2, a1);
        }
    }

    /// <summary>A light-weight polyline (DXF LWPOLYLINE).</summary>
    public partial class CADLWPolyLine : CADPolyLine
    {
        public override EntityType EntType { get { return EntityType.ctLWPolyline; } }
    }

    /// <summary>A single-line text (DXF TEXT). Rotation is in degrees; Point is the first alignment point (DXF 10).</summary>
    public partial class CADText : CADEntity
    {
        private string text = string.Empty;
        internal DPoint Point1;      // DXF 11, the second alignment point
        internal int HAlign;         // DXF 72
        internal int VAlign;         // DXF 73 (74 for attributes)
        internal double Oblique;     // DXF 51

        public CADText()
        {
            XScale = 1.0;
        }

        public DPoint Point { get; set; }
        public double Height { get; set; }
        /// <summary>Width factor (DXF 41).</summary>
        public double XScale { get; set; }
        public float Rotation { get; set; }
        public CADStyle Style { get; set; }

        public string Text
        {
            get { return text; }
            set { text = value ?? string.Empty; }
        }

        public override EntityType EntType { get { return EntityType.ctText; } }

        /// <summary>True when the text holds \U+XXXX or \M+nXXYY character codes.</summary>
        public bool IsUnicodeText
        {
            get { return text.IndexOf("\\U+", StringComparison.OrdinalIgnoreCase) >= 0 || text.IndexOf("\\M+", StringComparison.OrdinalIgnoreCase) >= 0; }
        }

        /// <summary>The text with its \U+ and \M+ character codes turned into the characters.</summary>
        public string UnicodeText
        {
            get { return TextCodes.Decode(text); }
        }

        /// <summary>The font file of the text's style (txt.shx when the style names none).</summary>
        public string FontName
        {
            get { return (Style != null && !string.IsNullOrEmpty(Style.PrimaryFont)) ? Style.PrimaryFont : "txt.shx"; }
        }

        public FontStyle TextStyle
        {
            get { return FontStyle.Regular; }
        }

        /// <summary>A font file with the .shx extension, or with none, is a CAD shape font.</summary>
        public bool IsSHXFont
        {
            get
            {
                string ext = System.IO.Path.GetExtension(FontName);
                return ext.Length == 0 || ext.Equals(".shx", StringComparison.OrdinalIgnoreCase);
            }
        }

        /// <summary>Maps glyph space (a glyph one unit high, baseline at y = 0) onto the drawing.</summary>
        public CADMatrix SHXMatrix
        {
            get { return CADMatrix.Build(Height * XScale, Height, Rotation, BaseLeft(EstimatedWidth())); }
        }

        /// <summary>
        /// Draws the text with a shape font from fonts into polylines (through matrix, or SHXMatrix when it is null);
        /// state is not used (SGLines passes Nothing). Adds nothing when fonts holds no font of this name: shape (.shx)
        /// files are not read here, so the list the converter hands over stays empty.
        /// </summary>
        public void ews(CADCollection<ap.ShxFont> fonts, CADCollection<CADCollection<DPoint>> polylines, CADMatrix matrix, object state)
        {
            if (fonts == null) return;
            foreach (ap.ShxFont font in fonts)
            {
                if (font != null && string.Equals(font.Name, FontName, StringComparison.OrdinalIgnoreCase))
                {
                    font.ebd(UnicodeText, matrix ?? SHXMatrix, polylines);
                    return;
                }
            }
        }

        internal double EstimatedWidth()
        {
            if ((HAlign == 3 || HAlign == 5) && VAlign == 0)
            {
                double dx = Point1.X - Point.X, dy = Point1.Y - Point.Y;
                double d = Math.Sqrt(dx * dx + dy * dy);
                if (d > 0) return d;
            }
            return TextCodes.EstimateWidth(TextCodes.Visible(text), Height) * (XScale > 0 ? XScale : 1.0);
        }

        /// <summary>Left end of the baseline, from the alignment (DXF 72/73).</summary>
        internal DPoint BaseLeft(double width)
        {
            bool useFirst = (HAlign == 0 || HAlign == 3 || HAlign == 5) && VAlign == 0;
            if (useFirst) return Point;
            double a = Rotation * Math.PI / 180.0;
            double ux = Math.Cos(a), uy = Math.Sin(a);
            double along = HAlign == 1 || HAlign == 4 ? width / 2 : HAlign == 2 ? width : 0.0;
            double up = HAlign == 4 || VAlign == 2 ? Height / 2 : VAlign == 3 ? Height : 0.0;
            return new DPoint(Point1.X - ux * along + uy * up, Point1.Y - uy * along - ux * up, Point1.Z);
        }

        internal override void AddExtents(ref DRect r)
        {
            double w = EstimatedWidth();
            CADMatrix m = CADMatrix.Build(1.0, 1.0, Rotation, BaseLeft(w));
            r.Expand(m.PtXMat(new DPoint(0, 0, 0)));
            r.Expand(m.PtXMat(new DPoint(w, 0, 0)));
            r.Expand(m.PtXMat(new DPoint(w, Height, 0)));
            r.Expand(m.PtXMat(new DPoint(0, Height, 0)));
        }
    }

    /// <summary>A shape (DXF SHAPE): a glyph of a shape font, by number.</summary>
    public partial class CADShape : CADText
    {
        public ushort ShapeNumber { get; set; }
        public override EntityType EntType { get { return EntityType.ctShape; } }
    }

    /// <summary>An attribute definition of a block (DXF ATTDEF): Text is its default value.</summary>
    public partial class CADAttdef : CADText
    {
        internal string Tag = string.Empty;     // DXF 2
        internal string Prompt = string.Empty;  // DXF 3
        internal int Flags;                     // DXF 70
        public override EntityType EntType { get { return EntityType.ctAttdef; } }
    }

    /// <summary>An attribute of a block insert (DXF ATTRIB): Text is its value.</summary>
    public partial class CADAttrib : CADAttdef
    {
        public override EntityType EntType { get { return EntityType.ctAttrib; } }
    }

    /// <summary>A multiline text (DXF MTEXT). Text keeps its formatting codes; Angle is in degrees.</summary>
    public partial class CADMText : CADEntity
    {
        private string text = string.Empty;
        internal double RefWidth;     // DXF 41
        internal int Attachment = 1;  // DXF 71: 1..9 = top/middle/bottom × left/centre/right

        public DPoint Point { get; set; }
        public double Height { get; set; }
        public double Angle { get; set; }
        internal CADStyle Style { get; set; }

        public string Text
        {
            get { return text; }
            set { text = value ?? string.Empty; }
        }

        public override EntityType EntType { get { return EntityType.ctMText; } }

        internal override void AddExtents(ref DRect r)
        {
            string[] lines = TextCodes.MTextPlain(text).Split('\n');
            double w = 0.0;
            int count = 0;
            foreach (string line in lines)
            {
                double lw = TextCodes.EstimateWidth(line, Height);
                if (RefWidth > 0 && lw > RefWidth)
                {
                    count += (int)Math.Ceiling(lw / RefWidth);
                    lw = RefWidth;
                }
                else
                {
                    count++;
                }
                if (lw > w) w = lw;
            }
            // lines stand 5/3 of the text height apart
            double h = Height * (1.0 + (count - 1) * 5.0 / 3.0);
            int col = (Attachment - 1) % 3, row = (Attachment - 1) / 3;
            double x0 = -col * w / 2.0;
            double yTop = row * h / 2.0;
            CADMatrix m = CADMatrix.Build(1.0, 1.0, Angle, Point);
            r.Expand(m.PtXMat(new DPoint(x0, yTop, 0)));
            r.Expand(m.PtXMat(new DPoint(x0 + w, yTop, 0)));
            r.Expand(m.PtXMat(new DPoint(x0 + w, yTop - h, 0)));
            r.Expand(m.PtXMat(new DPoint(x0, yTop - h, 0)));
        }
    }

    /// <summary>A group of entities (its Entities).</summary>
    public abstract partial class CADGroup : CADEntity
    {
    }

    /// <summary>A block definition (DXF BLOCK): its entities, drawn relative to the base Point.</summary>
    public partial class CADBlock : CADGroup
    {
        private int state;   // 0 not loaded, 1 loading, 2 loaded: a block that holds itself is not walked twice
        internal int Flags;

        internal string Name { get; set; }
        internal DPoint Point { get; set; }
        public override EntityType EntType { get { return EntityType.ctBlock; } }

        internal override void Loaded(CADConverter converter)
        {
            if (state != 0) return;
            state = 1;
            base.Loaded(converter);
            state = 2;
        }
    }

    /// <summary>A block insert (DXF INSERT); its Entities are its attributes (CADAttrib), placed in the drawing.</summary>
    public partial class CADInsert : CADEntity
    {
        internal string BlockName;

        public CADInsert()
        {
            Scale = new DPoint(1, 1, 1);
        }

        public CADBlock Block { get; set; }
        public DPoint Point { get; set; }
        public DPoint Scale { get; set; }
        /// <summary>Rotation in degrees.</summary>
        public double Angle { get; set; }
        public override EntityType EntType { get { return EntityType.ctInsert; } }

        internal override void Loaded(CADConverter converter)
        {
            if (Block != null && converter != null) converter.Loads(Block);
            base.Loaded(converter);
        }

        internal override void AddExtents(ref DRect r)
        {
            if (Block == null || DRect.IsBadRect(Block.Box)) return;
            DRect b = Block.Box;
            DPoint bp = Block.Point;
            CADMatrix m = CADMatrix.Build(Scale.X, Scale.Y, Angle, Point);
            foreach (DPoint p in new[] { new DPoint(b.left, b.bottom, b.z1), new DPoint(b.right, b.bottom, b.z1), new DPoint(b.right, b.top, b.z2), new DPoint(b.left, b.top, b.z2) })
            {
                DPoint q = m.PtXMat(new DPoint(p.X - bp.X, p.Y - bp.Y, (p.Z - bp.Z) * Scale.Z));
                r.Expand(q);
            }
        }
    }

    /// <summary>
    /// A proxy entity (DXF ACAD_PROXY_ENTITY). Its graphics are binary data, which are not decoded here, so it holds no
    /// entities of its own.
    /// </summary>
    public partial class CADProxy : CADEntity
    {
        public override EntityType EntType { get { return EntityType.ctProxy; } }
    }

    /// <summary>Text codes of DXF strings, and the width estimate used for text boxes.</summary>
    internal static partial class TextCodes
    {
        private static readonly Regex Escape = new Regex(@"\\([UuMm])\+([0-9A-Fa-f]{4,5})");

        /// <summary>\U+XXXX gives the UTF-16 character XXXX; \M+nXXYY the two bytes XXYY in code page n (5 = GB 2312).</summary>
        public static string Decode(string s)
        {
            if (string.IsNullOrEmpty(s) || s.IndexOf('\\') < 0) return s ?? string.Empty;
            return Escape.Replace(s, m =>
            {
                string hex = m.Groups[2].Value;
                try
                {
                    if (char.ToUpperInvariant(m.Groups[1].Value[0]) == 'U')
                    {
                        return ((char)Convert.ToInt32(hex.Substring(0, 4), 16)).ToString() + hex.Substring(4);
                    }
                    if (hex.Length < 5) return m.Value;
                    int[] pages = { 0, 932, 950, 949, 1361, 936 };
                    int n = hex[0] - '0';
                    if (n < 1 || n >= pages.Length) return m.Value;
                    byte[] bytes = { Convert.ToByte(hex.Substring(1, 2), 16), Convert.ToByte(hex.Substring(3, 2), 16) };
                    return Encoding.GetEncoding(pages[n]).GetString(bytes);
                }
                catch (Exception)
                {
                    return m.Value;
                }
            });
        }

        /// <summary>The glyphs a text shows: character codes decoded, %%nnn and %%c/%%d/%%p one glyph each, %%u/%%o none.</summary>
        public static string Visible(string s)
        {
            s = Decode(s);
            StringBuilder sb = new StringBuilder(s.Length);
            for (int i = 0; i < s.Length; i++)
            {
                if (s[i] == '%' && i + 2 < s.Length && s[i + 1] == '%')
                {
                    char c = char.ToLowerInvariant(s[i + 2]);
                    if (char.IsDigit(c))
                    {
                        int j = i + 2;
                        while (j < s.Length && j < i + 5 && char.IsDigit(s[j])) j++;
                        sb.Append('#');
                        i = j - 1;
                        continue;
                    }
                    if (c == 'c' || c == 'd' || c == 'p' || c == '%') { sb.Append('#'); i += 2; continue; }
                    if (c == 'u' || c == 'o' || c == 'k') { i += 2; continue; }
                }
                sb.Append(s[i]);
            }
            return sb.ToString();
        }

        /// <summary>The text of a multiline text without its formatting codes, one line per paragraph.</summary>
        public static string MTextPlain(string s)
        {
            s = Decode(s).Replace("\\P", "\n").Replace("\\~", " ");
            s = Regex.Replace(s, @"\\S(.*?)[/#\^](.*?)(;|$)", "$1/$2");
            s = Regex.Replace(s, @"\\[ACFHQTWfp][^;]*;|\\[LlOoKk]|(?<!\\)[{}]", "");
            s = Regex.Replace(s, @"\\([\\{}])", "$1");
            return Visible(s);
        }

        public static double EstimateWidth(string s, double height)
        {
            double w = 0.0;
            foreach (char c in s)
            {
                w += IsWide(c) ? height : height * 0.7;
            }
            return w;
        }

        private static bool IsWide(char c)
        {
            return (c >= 0x1100 && c <= 0x115F) || (c >= 0x2E80 && c <= 0xA4CF) || (c >= 0xAC00 && c <= 0xD7A3) ||
                   (c >= 0xF900 && c <= 0xFAFF) || (c >= 0xFE30 && c <= 0xFE4F) || (c >= 0xFF00 && c <= 0xFF60) ||
                   (c >= 0xFFE0 && c <= 0xFFE6);
        }
    }
}
