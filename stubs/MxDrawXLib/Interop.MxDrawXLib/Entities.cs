// Stand-in for the MxDraw CAD control's COM interop assembly (Interop.MxDrawXLib): the entities — lines, arcs,
// circles, ellipses, polylines, texts, multiline texts, attribute definitions, block references, hatches,
// dimensions and the program's custom entities — with the properties and queries the callers in 009, 024, 027, 055,
// 065 and 066 use (layer, colour, line type, extended data, bounding box, start/end points, copy, move, rotate,
// explode). Each entity also gives its outline (the polylines it is drawn with), which the control draws and the
// selection sets test. Text extents are estimated from the height (a CJK character as wide as high, others 0.7 of
// it), as no font metrics are to be had for the drawing's fonts.
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;

namespace MxDrawXLib
{
    /// <summary>A 2D affine map: x' = A x + B y + E, y' = C x + D y + F.</summary>
    internal partial struct Affine
    {
        public double A, B, C, D, E, F;

        public static Affine Rotate(double cx, double cy, double angle)
        {
            double c = Math.Cos(angle), s = Math.Sin(angle);
            return new Affine { A = c, B = -s, C = s, D = c, E = cx - c * cx + s * cy, F = cy - s * cx - c * cy };
        }

        /// <summary>Block space to the reference's space: the base point to the position, scaled, then turned.</summary>
        public static Affine Insert(MxDrawPoint basePt, MxDrawPoint pos, double scale, double rotation)
        {
            double c = Math.Cos(rotation) * scale, s = Math.Sin(rotation) * scale;
            return new Affine { A = c, B = -s, C = s, D = c, E = pos.x - c * basePt.x + s * basePt.y, F = pos.y - s * basePt.x - c * basePt.y };
        }

        public MxDrawPoint Apply(MxDrawPoint p) { return MxDrawPoint.Of(A * p.x + B * p.y + E, C * p.x + D * p.y + F, p.z); }
        public MxDrawPoint ApplyVector(MxDrawPoint v) { return MxDrawPoint.Of(A * v.x + B * v.y, C * v.x + D * v.y, v.z); }
        public double Angle { get { return Math.Atan2(C, A); } }
        public double Scale { get { return Math.Sqrt(A * A + C * C); } }
    }

    /// <summary>The entity members that the program reaches through the interface.</summary>
    public partial interface IMxDrawEntity
    {
        string Layer { get; set; }
        MxDrawMcCmColor TrueColor { get; set; }
        string LineType { get; set; }
    }

    public partial class MxDrawEntity : MxDrawMcDbObject, IMxDrawEntity
    {
        internal MxDrawBlockTableRecord Owner;
        internal string layer = "0";
        internal MxDrawMcCmColor color = new MxDrawMcCmColorClass();
        internal string lineType = "ByLayer";
        // extended data: application name -> its values (strings)
        internal Dictionary<string, List<string>> XData = new Dictionary<string, List<string>>(StringComparer.OrdinalIgnoreCase);

        public string Layer
        {
            get { return layer; }
            set
            {
                layer = string.IsNullOrEmpty(value) ? "0" : value;
                if (Db != null) Db.Layers.Add(layer);
            }
        }

        public MCAD_COLOR colorIndex
        {
            get { return (MCAD_COLOR)color.Index; }
            set { color = new MxDrawMcCmColorClass { Index = (int)value }; }
        }

        public MxDrawMcCmColor TrueColor
        {
            get { return color.Copy(); }
            set { color = value.Copy(); }
        }

        public string LineType
        {
            get { return lineType; }
            set { lineType = value; }
        }

        /// <summary>The entity's type name as DXF writes it (LINE, ARC, TEXT, INSERT, …).</summary>
        public virtual string Dxf0 { get { return ""; } }

        /// <summary>The values that an application stored with the entity (empty when none).</summary>
        public MxDrawResbuf GetXData(string appName)
        {
            var res = new MxDrawResbufClass();
            List<string> values;
            if (XData.TryGetValue(appName ?? "", out values))
                foreach (var v in values) res.AddString(v);
            return res;
        }

        /// <summary>The names of the applications that stored data with the entity.</summary>
        public MxDrawResbuf GetAllAppName()
        {
            var res = new MxDrawResbufClass();
            foreach (var k in XData.Keys) res.AddString(k);
            return res;
        }

        /// <summary>The smallest axis-parallel box around the entity.</summary>
        public void GetBoundingBox(out MxDrawPoint minPoint, out MxDrawPoint maxPoint)
        {
            double x0 = double.MaxValue, y0 = double.MaxValue, x1 = double.MinValue, y1 = double.MinValue;
            foreach (var line in Outline())
                for (int i = 0; i + 1 < line.Length; i += 2)
                {
                    x0 = Math.Min(x0, line[i]); x1 = Math.Max(x1, line[i]);
                    y0 = Math.Min(y0, line[i + 1]); y1 = Math.Max(y1, line[i + 1]);
                }
            if (x0 > x1) { x0 = x1 = y0 = y1 = 0; }
            minPoint = MxDrawPoint.Of(x0, y0);
            maxPoint = MxDrawPoint.Of(x1, y1);
        }

        /// <summary>The bounding box as two points: the lower left and the upper right corner.</summary>
        public MxDrawPoints GetBoundingBox2()
        {
            MxDrawPoint a, b;
            GetBoundingBox(out a, out b);
            var pts = new MxDrawPointsClass();
            pts.List.Add(a);
            pts.List.Add(b);
            return pts;
        }

        /// <summary>A copy that belongs to no database.</summary>
        public MxDrawEntity Clone()
        {
            var e = (MxDrawEntity)MemberwiseClone();
            e.Db = null; e.Id = 0; e.Erased = false; e.Owner = null;
            e.color = color.Copy();
            e.XData = new Dictionary<string, List<string>>(StringComparer.OrdinalIgnoreCase);
            foreach (var kv in XData) e.XData[kv.Key] = new List<string>(kv.Value);
            e.CopyGeometry();
            return e;
        }

        public void Move(MxDrawPoint fromPoint, MxDrawPoint toPoint)
        {
            Transform(new Affine { A = 1, D = 1, E = toPoint.x - fromPoint.x, F = toPoint.y - fromPoint.y });
        }

        /// <summary>Turns the entity about the base point by the angle (radians, counter-clockwise).</summary>
        public void Rotate(MxDrawPoint basePoint, double angle)
        {
            Transform(Affine.Rotate(basePoint.x, basePoint.y, angle));
        }

        /// <summary>Its parts as entities of no database (ExplodeEx), or Nothing for an entity that has no parts.</summary>
        public override MxDrawResbuf GetProp(string name)
        {
            if (name == "ExplodeEx")
            {
                var parts = Parts();
                if (parts == null) return null;
                var res = new MxDrawResbufClass();
                foreach (var p in parts) res.AddObject(p);
                return res;
            }
            return base.GetProp(name);
        }

        // --- what each kind of entity supplies ---
        internal virtual void CopyGeometry() { }
        internal virtual void Transform(Affine t) { }
        /// <summary>The polylines the entity is drawn with, each as x0, y0, x1, y1, …</summary>
        internal virtual List<double[]> Outline() { return new List<double[]>(); }
        internal virtual List<MxDrawEntity> Parts() { return null; }

        /// <summary>The parts added to the entity's own block (explode), the entity itself kept.</summary>
        internal List<MxDrawEntity> ExplodeInPlace()
        {
            var parts = Parts();
            if (parts == null || Owner == null) return parts;
            foreach (var p in parts) Owner.Append(p);
            return parts;
        }

        internal MxDrawPoint OwnerBase { get { return Owner != null ? Owner.Base : MxDrawPoint.Of(0, 0); } }

        internal static double[] Arc(double cx, double cy, double r, double a0, double a1)
        {
            while (a1 <= a0) a1 += 2 * Math.PI;
            int n = Math.Max(8, (int)Math.Ceiling((a1 - a0) / (Math.PI / 32)));
            var pts = new double[2 * (n + 1)];
            for (int i = 0; i <= n; i++)
            {
                double a = a0 + (a1 - a0) * i / n;
                pts[2 * i] = cx + r * Math.Cos(a);
                pts[2 * i + 1] = cy + r * Math.Sin(a);
            }
            return pts;
        }

        /// <summary>The estimated width of a text of that height (see the file's head).</summary>
        internal static double TextWidth(string text, double height, double widthFactor)
        {
            double w = 0;
            foreach (char ch in text ?? "") w += ch >= 0x2E80 ? 1.0 : 0.7;
            return w * height * (widthFactor > 0 ? widthFactor : 1);
        }

        /// <summary>A box of width w and height h whose local (dx, dy) corner offset is placed at p, turned by angle.</summary>
        internal static double[] Box(MxDrawPoint p, double dx, double dy, double w, double h, double angle)
        {
            double c = Math.Cos(angle), s = Math.Sin(angle);
            double[] lx = { dx, dx + w, dx + w, dx, dx }, ly = { dy, dy, dy + h, dy + h, dy };
            var pts = new double[10];
            for (int i = 0; i < 5; i++)
            {
                pts[2 * i] = p.x + lx[i] * c - ly[i] * s;
                pts[2 * i + 1] = p.y + lx[i] * s + ly[i] * c;
            }
            return pts;
        }
    }

    public partial class MxDrawCurve : MxDrawEntity
    {
        public virtual MxDrawPoint GetStartPoint() { return MxDrawPoint.Of(0, 0); }
        public virtual MxDrawPoint GetEndPoint() { return MxDrawPoint.Of(0, 0); }
    }

    public partial class MxDrawLine : MxDrawCurve
    {
        internal MxDrawPoint Start = MxDrawPoint.Of(0, 0), End = MxDrawPoint.Of(0, 0);

        public MxDrawPoint StartPoint { get { return Start.Copy(); } set { Start = value.Copy(); } }
        public MxDrawPoint EndPoint { get { return End.Copy(); } set { End = value.Copy(); } }
        public override string Dxf0 { get { return "LINE"; } }
        public override MxDrawPoint GetStartPoint() { return Start.Copy(); }
        public override MxDrawPoint GetEndPoint() { return End.Copy(); }

        internal override void CopyGeometry() { Start = Start.Copy(); End = End.Copy(); }
        internal override void Transform(Affine t) { Start = t.Apply(Start); End = t.Apply(End); }
        internal override List<double[]> Outline() { return new List<double[]> { new[] { Start.x, Start.y, End.x, End.y } }; }
    }

    public partial class MxDrawCircle : MxDrawCurve
    {
        internal MxDrawPoint C = MxDrawPoint.Of(0, 0);

        public MxDrawPoint Center { get { return C.Copy(); } set { C = value.Copy(); } }
        public double Radius { get; set; }
        public override string Dxf0 { get { return "CIRCLE"; } }
        public override MxDrawPoint GetStartPoint() { return MxDrawPoint.Of(C.x + Radius, C.y, C.z); }
        public override MxDrawPoint GetEndPoint() { return GetStartPoint(); }

        internal override void CopyGeometry() { C = C.Copy(); }
        internal override void Transform(Affine t) { C = t.Apply(C); Radius *= t.Scale; }
        internal override List<double[]> Outline() { return new List<double[]> { Arc(C.x, C.y, Radius, 0, 2 * Math.PI) }; }
    }

    /// <summary>An arc counter-clockwise from StartAngle to EndAngle (radians).</summary>
    public partial class MxDrawArc : MxDrawCurve
    {
        internal MxDrawPoint C = MxDrawPoint.Of(0, 0);

        public MxDrawPoint Center { get { return C.Copy(); } set { C = value.Copy(); } }
        public double Radius { get; set; }
        public double StartAngle { get; set; }
        public double EndAngle { get; set; }
        public override string Dxf0 { get { return "ARC"; } }
        public override MxDrawPoint GetStartPoint() { return MxDrawPoint.Of(C.x + Radius * Math.Cos(StartAngle), C.y + Radius * Math.Sin(StartAngle), C.z); }
        public override MxDrawPoint GetEndPoint() { return MxDrawPoint.Of(C.x + Radius * Math.Cos(EndAngle), C.y + Radius * Math.Sin(EndAngle), C.z); }

        internal override void CopyGeometry() { C = C.Copy(); }
        internal override void Transform(Affine t)
        {
            C = t.Apply(C); Radius *= t.Scale;
            StartAngle += t.Angle; EndAngle += t.Angle;
        }
        internal override List<double[]> Outline() { return new List<double[]> { Arc(C.x, C.y, Radius, StartAngle, EndAngle) }; }
    }

    /// <summary>An ellipse (or elliptical arc from StartAngle to EndAngle, parameters in radians).</summary>
    public partial class MxDrawEllipse : MxDrawCurve
    {
        internal MxDrawPoint C = MxDrawPoint.Of(0, 0), Major = MxDrawPoint.Of(1, 0);
        internal double StartAngle, EndAngle = 2 * Math.PI;

        public MxDrawPoint Center { get { return C.Copy(); } set { C = value.Copy(); } }
        public double RadiusRatio { get; set; } = 1;
        public override string Dxf0 { get { return "ELLIPSE"; } }
        public override MxDrawPoint GetStartPoint() { return At(StartAngle); }
        public override MxDrawPoint GetEndPoint() { return At(EndAngle); }

        private MxDrawPoint At(double p)
        {
            double mx = Major.x, my = Major.y;
            return MxDrawPoint.Of(C.x + mx * Math.Cos(p) - my * RadiusRatio * Math.Sin(p), C.y + my * Math.Cos(p) + mx * RadiusRatio * Math.Sin(p));
        }

        internal override void CopyGeometry() { C = C.Copy(); Major = Major.Copy(); }
        internal override void Transform(Affine t) { C = t.Apply(C); Major = t.ApplyVector(Major); }
        internal override List<double[]> Outline()
        {
            double a1 = EndAngle;
            while (a1 <= StartAngle) a1 += 2 * Math.PI;
            const int n = 64;
            var pts = new double[2 * (n + 1)];
            for (int i = 0; i <= n; i++)
            {
                var p = At(StartAngle + (a1 - StartAngle) * i / n);
                pts[2 * i] = p.x; pts[2 * i + 1] = p.y;
            }
            return new List<double[]> { pts };
        }
    }

    /// <summary>A polyline of vertices with bulges (the tangent of a quarter of each arc's angle; 0 for a straight segment).</summary>
    public partial class MxDrawPolyline : MxDrawCurve
    {
        internal sealed partial class Vertex
        {
            public MxDrawPoint Pt; public double Bulge, StartWidth, EndWidth;
        }

        internal List<Vertex> Vertices = new List<Vertex>();

        internal bool IsClosedStatus;
        public int NumVerts { get { return Vertices.Count; } }
        public override string Dxf0 { get { return "LWPOLYLINE"; } }

        /// <summary>Adds a vertex at the index (past the end when the index is out of range). A width of -1 keeps the polyline's width.</summary>
        public void AddVertexAt(MxDrawPoint pt, double bulge, double startWidth, double endWidth)
        {
            Vertices.Add(new Vertex { Pt = pt.Copy(), Bulge = bulge, StartWidth = Math.Max(0, startWidth), EndWidth = Math.Max(0, endWidth) });
        }

        public MxDrawPoint GetPointAt(int index) { return Vertices[index].Pt.Copy(); }
        public double GetBulgeAt(int index) { return Vertices[index].Bulge; }
        public override MxDrawPoint GetStartPoint() { return Vertices.Count == 0 ? MxDrawPoint.Of(0, 0) : Vertices[0].Pt.Copy(); }
        public override MxDrawPoint GetEndPoint()
        {
            if (Vertices.Count == 0) return MxDrawPoint.Of(0, 0);
            return (IsClosedStatus ? Vertices[0] : Vertices[Vertices.Count - 1]).Pt.Copy();
        }

        internal override void CopyGeometry()
        {
            var list = new List<Vertex>();
            foreach (var v in Vertices) list.Add(new Vertex { Pt = v.Pt.Copy(), Bulge = v.Bulge, StartWidth = v.StartWidth, EndWidth = v.EndWidth });
            Vertices = list;
        }

        internal override void Transform(Affine t)
        {
            foreach (var v in Vertices) { v.Pt = t.Apply(v.Pt); v.StartWidth *= t.Scale; v.EndWidth *= t.Scale; }
        }

        internal override List<double[]> Outline() { return new List<double[]> { Path(Vertices, IsClosedStatus) }; }

        /// <summary>The points along vertices with bulges, arcs split into short segments.</summary>
        internal static double[] Path(List<Vertex> vs, bool closed)
        {
            var pts = new List<double>();
            int n = vs.Count, segs = closed ? n : n - 1;
            if (n == 0) return new double[0];
            pts.Add(vs[0].Pt.x); pts.Add(vs[0].Pt.y);
            for (int i = 0; i < segs; i++)
            {
                MxDrawPoint a = vs[i].Pt, b = vs[(i + 1) % n].Pt;
                double bulge = vs[i].Bulge;
                if (Math.Abs(bulge) > 1e-9)
                {
                    double theta = 4 * Math.Atan(bulge), chord = a.DistanceTo(b);
                    if (chord > 1e-12)
                    {
                        double r = chord / (2 * Math.Sin(Math.Abs(theta) / 2));
                        // the centre lies on the chord's perpendicular bisector, left of a->b for a bulge below 1
                        double h = chord / 2 / Math.Tan(theta / 2);
                        double cx = (a.x + b.x) / 2 - (b.y - a.y) / chord * h, cy = (a.y + b.y) / 2 + (b.x - a.x) / chord * h;
                        double a0 = Math.Atan2(a.y - cy, a.x - cx);
                        int k = Math.Max(4, (int)Math.Ceiling(Math.Abs(theta) / (Math.PI / 32)));
                        for (int j = 1; j < k; j++)
                        {
                            double ang = a0 + theta * j / k;
                            pts.Add(cx + r * Math.Cos(ang)); pts.Add(cy + r * Math.Sin(ang));
                        }
                    }
                }
                pts.Add(b.x); pts.Add(b.y);
            }
            return pts.ToArray();
        }
    }

    public partial class MxDrawPolylineClass : MxDrawPolyline { }

    /// <summary>A single-line text. With a horizontal or vertical mode other than left/baseline it stands at its alignment point.</summary>
    public partial class MxDrawText : MxDrawEntity
    {
        internal MxDrawPoint Pos = MxDrawPoint.Of(0, 0), Align;

        public string TextString { get; set; } = "";
        public double Height { get; set; } = 1;
        public double Rotation { get; set; }
        internal double WidthFactor = 1;
        internal string TextStyle = "Standard";
        public MCAD_McHorizontalAlignment horizontalMode { get; set; }
        public MCAD_McVerticalAlignment verticalMode { get; set; }
        public MxDrawPoint Position { get { return Pos.Copy(); } set { Pos = value.Copy(); } }
        public MxDrawPoint AlignmentPoint { get { return (Align ?? Pos).Copy(); } set { Align = value.Copy(); } }
        public override string Dxf0 { get { return "TEXT"; } }

        internal bool Aligned { get { return horizontalMode != MCAD_McHorizontalAlignment.mcHorizontalAlignmentLeft || verticalMode != MCAD_McVerticalAlignment.mcVerticalAlignmentBaseline; } }

        internal override void CopyGeometry() { Pos = Pos.Copy(); if (Align != null) Align = Align.Copy(); }

        internal override void Transform(Affine t)
        {
            Pos = t.Apply(Pos);
            if (Align != null) Align = t.Apply(Align);
            Rotation += t.Angle; Height *= t.Scale;
        }

        /// <summary>The point the text hangs from, and the offset of its lower left corner from it (text axes).</summary>
        internal MxDrawPoint Anchor(out double dx, out double dy)
        {
            double w = TextWidth(TextString, Height, WidthFactor);
            dx = 0; dy = 0;
            if (!Aligned) return Pos;
            if (horizontalMode == MCAD_McHorizontalAlignment.mcHorizontalAlignmentCenter) dx = -w / 2;
            else if (horizontalMode == MCAD_McHorizontalAlignment.mcHorizontalAlignmentRight) dx = -w;
            if (verticalMode == MCAD_McVerticalAlignment.mcVerticalAlignmentMiddle) dy = -Height / 2;
            else if (verticalMode == MCAD_McVerticalAlignment.mcVerticalAlignmentTop) dy = -Height;
            return Align ?? Pos;
        }

        internal override List<double[]> Outline()
        {
            double dx, dy;
            var p = Anchor(out dx, out dy);
            return new List<double[]> { Box(p, dx, dy, TextWidth(TextString, Height, WidthFactor), Height, Rotation) };
        }
    }

    public partial class MxDrawAttributeDefinition : MxDrawText
    {
        public string Tag { get; set; } = "";
        public override string Dxf0 { get { return "ATTDEF"; } }
    }

    /// <summary>A multiline text: lines split at \P, hanging from its location by its attachment (1 top left … 9 bottom right).</summary>
    public partial class MxDrawMText : MxDrawEntity
    {
        internal MxDrawPoint Loc = MxDrawPoint.Of(0, 0);
        internal int Attachment = 1;

        public string Contents { get; set; } = "";
        internal double TextHeight = 1, Width;
        public double Rotation { get; set; }
        public MxDrawPoint Location { get { return Loc.Copy(); } set { Loc = value.Copy(); } }
        public override string Dxf0 { get { return "MTEXT"; } }

        /// <summary>The text without its formatting codes, one string per line.</summary>
        internal string[] PlainLines()
        {
            string s = Contents ?? "";
            s = Regex.Replace(s, @"\\[PpNn]", "\n");
            s = Regex.Replace(s, @"\\[AaCcFfHhQqTtWw][^;]*;", "");
            s = Regex.Replace(s, @"\\S([^;]*)[/#^]([^;]*);", "$1/$2");
            s = Regex.Replace(s, @"\\[LlOoKk]", "");
            s = s.Replace("\\~", " ").Replace("{", "").Replace("}", "").Replace("\\\\", "\\");
            return s.Split('\n');
        }

        internal string PlainText { get { return string.Join(Environment.NewLine, PlainLines()); } }

        internal override void CopyGeometry() { Loc = Loc.Copy(); }
        internal override void Transform(Affine t) { Loc = t.Apply(Loc); Rotation += t.Angle; TextHeight *= t.Scale; Width *= t.Scale; }

        internal void Extent(out double w, out double h, out double dx, out double dy)
        {
            var lines = PlainLines();
            w = 0;
            foreach (var l in lines) w = Math.Max(w, TextWidth(l, TextHeight, 1));
            h = TextHeight * (1.6 * (lines.Length - 1) + 1);
            int col = (Attachment - 1) % 3, row = (Attachment - 1) / 3;
            dx = col == 0 ? 0 : col == 1 ? -w / 2 : -w;
            dy = row == 0 ? -h : row == 1 ? -h / 2 : 0;
        }

        internal override List<double[]> Outline()
        {
            double w, h, dx, dy;
            Extent(out w, out h, out dx, out dy);
            return new List<double[]> { Box(Loc, dx, dy, w, h, Rotation) };
        }

        internal override List<MxDrawEntity> Parts()
        {
            double w, h, dx, dy;
            Extent(out w, out h, out dx, out dy);
            var parts = new List<MxDrawEntity>();
            var lines = PlainLines();
            double c = Math.Cos(Rotation), s = Math.Sin(Rotation);
            for (int i = 0; i < lines.Length; i++)
            {
                double ly = dy + h - TextHeight - i * 1.6 * TextHeight;
                var t = new MxDrawText { TextString = lines[i], Height = TextHeight, Rotation = Rotation, layer = layer, color = color.Copy() };
                t.Pos = MxDrawPoint.Of(Loc.x + dx * c - ly * s, Loc.y + dx * s + ly * c, Loc.z);
                parts.Add(t);
            }
            return parts;
        }
    }

    /// <summary>An insert of a block: its entities placed at the position, scaled and turned.</summary>
    public partial class MxDrawBlockReference : MxDrawEntity
    {
        internal MxDrawPoint Pos = MxDrawPoint.Of(0, 0);
        internal string BlockName = "";

        public MxDrawPoint Position { get { return Pos.Copy(); } set { Pos = value.Copy(); } }
        public double Rotation { get; set; }
        internal double ScaleFactor = 1;
        public override string Dxf0 { get { return "INSERT"; } }

        public MxDrawBlockTableRecord BlockTableRecord { get { return Db == null ? null : Db.Blocks.Find(BlockName); } }

        /// <summary>Adds the block's entities, placed as this reference places them, to the reference's own block.</summary>
        public MxDrawResbuf Explode()
        {
            var res = new MxDrawResbufClass();
            var parts = ExplodeInPlace();
            if (parts != null) foreach (var p in parts) res.AddObject(p);
            return res;
        }

        internal override void CopyGeometry() { Pos = Pos.Copy(); }
        internal override void Transform(Affine t) { Pos = t.Apply(Pos); Rotation += t.Angle; ScaleFactor *= t.Scale; }

        internal override List<double[]> Outline()
        {
            var all = new List<double[]>();
            var parts = Parts();
            if (parts != null) foreach (var p in parts) all.AddRange(p.Outline());
            return all;
        }

        internal override List<MxDrawEntity> Parts()
        {
            var rec = BlockTableRecord;
            if (rec == null) return new List<MxDrawEntity>();
            var t = Affine.Insert(rec.Base, Pos, ScaleFactor, Rotation);
            var parts = new List<MxDrawEntity>();
            foreach (var e in rec.Entities)
            {
                if (e.Erased) continue;
                var p = e.Clone();
                p.Transform(t);
                if (p.layer == "0") p.layer = layer;
                if (p.color.IsByBlock) p.color = color.Copy();
                parts.Add(p);
            }
            return parts;
        }
    }

    /// <summary>A hatch: closed loops (vertices with bulges) filled with a pattern, drawn here as a solid fill.</summary>
    public partial class MxDrawHatch : MxDrawEntity
    {
        internal List<List<MxDrawPolyline.Vertex>> Loops = new List<List<MxDrawPolyline.Vertex>>();

        public string PatternName { get; set; } = "SOLID";
        public override string Dxf0 { get { return "HATCH"; } }

        internal override void CopyGeometry()
        {
            var loops = new List<List<MxDrawPolyline.Vertex>>();
            foreach (var l in Loops)
            {
                var copy = new List<MxDrawPolyline.Vertex>();
                foreach (var v in l) copy.Add(new MxDrawPolyline.Vertex { Pt = v.Pt.Copy(), Bulge = v.Bulge });
                loops.Add(copy);
            }
            Loops = loops;
        }

        internal override void Transform(Affine t) { foreach (var l in Loops) foreach (var v in l) v.Pt = t.Apply(v.Pt); }

        internal override List<double[]> Outline()
        {
            var all = new List<double[]>();
            foreach (var l in Loops) all.Add(MxDrawPolyline.Path(l, true));
            return all;
        }
    }

    /// <summary>
    /// A dimension between two points, its text at the text position. A dimension read from a file draws with the
    /// block the file gives it; one without a block is a line between its points and its text.
    /// </summary>
    public partial class MxDrawDimension : MxDrawEntity
    {
        internal MxDrawPoint P1 = MxDrawPoint.Of(0, 0), P2 = MxDrawPoint.Of(0, 0), TextPos = MxDrawPoint.Of(0, 0);
        internal string BlockName = "";
        internal double TextHeight = 2.5;

        /// <summary>The text written over the measurement; empty when the measurement itself is shown.</summary>
        public string DimensionText { get; set; } = "";
        public override string Dxf0 { get { return "DIMENSION"; } }

        internal override void CopyGeometry() { P1 = P1.Copy(); P2 = P2.Copy(); TextPos = TextPos.Copy(); }
        internal override void Transform(Affine t) { P1 = t.Apply(P1); P2 = t.Apply(P2); TextPos = t.Apply(TextPos); TextHeight *= t.Scale; }

        internal override List<double[]> Outline()
        {
            var all = new List<double[]>();
            foreach (var p in Parts()) all.AddRange(p.Outline());
            return all;
        }

        internal override List<MxDrawEntity> Parts()
        {
            var parts = new List<MxDrawEntity>();
            var rec = Db == null || BlockName == "" ? null : Db.Blocks.Find(BlockName);
            if (rec != null)
            {
                foreach (var e in rec.Entities)
                {
                    if (e.Erased) continue;
                    var p = e.Clone();
                    if (p.layer == "0") p.layer = layer;
                    if (p.color.IsByBlock) p.color = color.Copy();
                    parts.Add(p);
                }
                return parts;
            }
            parts.Add(new MxDrawLine { Start = P1.Copy(), End = P2.Copy(), layer = layer, color = color.Copy() });
            string text = DimensionText == "" || DimensionText == "<>"
                ? Math.Round(P1.DistanceTo(P2), 2).ToString(System.Globalization.CultureInfo.InvariantCulture)
                : DimensionText.Replace("<>", Math.Round(P1.DistanceTo(P2), 2).ToString(System.Globalization.CultureInfo.InvariantCulture));
            var t = new MxDrawText
            {
                TextString = text, Height = TextHeight, Rotation = Math.Atan2(P2.y - P1.y, P2.x - P1.x), layer = layer, color = color.Copy(),
                horizontalMode = MCAD_McHorizontalAlignment.mcHorizontalAlignmentCenter, verticalMode = MCAD_McVerticalAlignment.mcVerticalAlignmentMiddle
            };
            t.Pos = TextPos.Copy(); t.Align = TextPos.Copy();
            parts.Add(t);
            return parts;
        }
    }

    /// <summary>
    /// An entity of a type the program defines (named by its GUID), holding the named values the program gives it.
    /// The program draws such entities itself; the stand-in draws nothing for them.
    /// </summary>
    public partial class MxDrawCustomEntity : MxDrawEntity
    {
        internal string TypeGuid = "";
        internal Dictionary<string, string> Strings = new Dictionary<string, string>();

        public override string Dxf0 { get { return "MXCUSTOMENTITY"; } }

        public string GetString(string name)
        {
            string v;
            return Strings.TryGetValue(name, out v) ? v : "";
        }

        internal override void CopyGeometry() { Strings = new Dictionary<string, string>(Strings); }
    }
}
