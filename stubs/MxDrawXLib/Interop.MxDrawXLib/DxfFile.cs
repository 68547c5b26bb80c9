// Stand-in for the MxDraw CAD control's COM interop assembly (Interop.MxDrawXLib): how the stand-in keeps a drawing
// in a file. It writes and reads ASCII DXF (the open exchange format of CAD drawings): the layer and text style
// tables, the blocks and the entities it holds, with their extended data. It writes AC1021 (UTF-8); it reads UTF-8
// from AC1021 on, and older files in their $DWGCODEPAGE (ANSI_936 = GBK). Binary DWG files are not read (Read says
// False). Custom entities (the program's own types) are not written: the program keeps their data itself.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;

namespace MxDrawXLib
{
    internal static partial class DxfFile
    {
        private static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        private const double Deg = 180 / Math.PI;

        // ------------------------------------------------------------------ writing
        public static void Write(MxDrawDatabase db, string fileName)
        {
            var w = new StringBuilder();
            Action<int, object> g = (code, value) =>
                w.Append(code.ToString(Inv)).Append("\r\n").Append(Convert.ToString(value, Inv)).Append("\r\n");
            g(0, "SECTION"); g(2, "HEADER"); g(9, "$ACADVER"); g(1, "AC1021"); g(0, "ENDSEC");

            g(0, "SECTION"); g(2, "TABLES");
            g(0, "TABLE"); g(2, "LAYER"); g(70, db.Layers.Records.Count);
            foreach (var l in db.Layers.Records)
            {
                if (l.Erased) continue;
                var c = l.Color;
                g(0, "LAYER"); g(5, l.handle); g(2, l.Name); g(70, l.IsLocked ? 4 : 0);
                int aci = c.Index > 0 && c.Index < 256 ? c.Index : 7;
                g(62, l.LayerOff ? -aci : aci);
                if (c.Index < 0) g(420, c.Rgb);
                g(6, "CONTINUOUS");
            }
            g(0, "ENDTAB");
            g(0, "TABLE"); g(2, "STYLE"); g(70, db.TextStyles.Count);
            foreach (var s in db.TextStyles) { g(0, "STYLE"); g(2, s.Key); g(70, 0); g(3, s.Value[0]); g(41, s.Value[1]); }
            g(0, "ENDTAB");
            g(0, "ENDSEC");

            g(0, "SECTION"); g(2, "BLOCKS");
            foreach (var b in db.Blocks.Records)
            {
                if (b.Erased || b == db.ModelSpace) continue;
                g(0, "BLOCK"); g(8, "0"); g(2, b.Name); g(70, 0); g(10, b.Base.x); g(20, b.Base.y); g(30, b.Base.z); g(3, b.Name);
                foreach (var e in b.Entities) WriteEntity(g, e);
                g(0, "ENDBLK"); g(8, "0");
            }
            g(0, "ENDSEC");

            g(0, "SECTION"); g(2, "ENTITIES");
            foreach (var e in db.ModelSpace.Entities) WriteEntity(g, e);
            g(0, "ENDSEC");
            g(0, "EOF");
            File.WriteAllText(fileName, w.ToString(), new UTF8Encoding(false));
        }

        private static void WriteEntity(Action<int, object> g, MxDrawEntity e)
        {
            if (e.Erased || e is MxDrawCustomEntity) return;
            g(0, e.Dxf0); g(5, e.handle); g(8, e.layer);
            if (e.color.Index >= 0 && e.color.Index != 256) g(62, e.color.Index);
            if (e.color.Index < 0) g(420, e.color.Rgb);
            if (!string.Equals(e.lineType, "ByLayer", StringComparison.OrdinalIgnoreCase)) g(6, e.lineType);
            Action<int, MxDrawPoint> pt = (code, p) => { g(code, p.x); g(code + 10, p.y); g(code + 20, p.z); };

            var line = e as MxDrawLine;
            var circle = e as MxDrawCircle;
            var arc = e as MxDrawArc;
            var ellipse = e as MxDrawEllipse;
            var pl = e as MxDrawPolyline;
            var text = e as MxDrawText;
            var mtext = e as MxDrawMText;
            var insert = e as MxDrawBlockReference;
            var hatch = e as MxDrawHatch;
            var dim = e as MxDrawDimension;
            if (line != null) { pt(10, line.Start); pt(11, line.End); }
            else if (circle != null) { pt(10, circle.C); g(40, circle.Radius); }
            else if (arc != null) { pt(10, arc.C); g(40, arc.Radius); g(50, arc.StartAngle * Deg); g(51, arc.EndAngle * Deg); }
            else if (ellipse != null)
            {
                pt(10, ellipse.C); pt(11, ellipse.Major); g(40, ellipse.RadiusRatio); g(41, ellipse.StartAngle); g(42, ellipse.EndAngle);
            }
            else if (pl != null)
            {
                g(90, pl.Vertices.Count); g(70, pl.IsClosedStatus ? 1 : 0);
                foreach (var v in pl.Vertices)
                {
                    g(10, v.Pt.x); g(20, v.Pt.y);
                    if (v.StartWidth != 0 || v.EndWidth != 0) { g(40, v.StartWidth); g(41, v.EndWidth); }
                    if (v.Bulge != 0) g(42, v.Bulge);
                }
            }
            else if (text != null)
            {
                pt(10, text.Pos); g(40, text.Height); g(1, text.TextString); g(50, text.Rotation * Deg);
                g(41, text.WidthFactor); g(7, text.TextStyle); g(72, (int)text.horizontalMode);
                if (text.Aligned) pt(11, text.AlignmentPoint);
                var att = text as MxDrawAttributeDefinition;
                if (att != null) { g(3, att.Tag); g(2, att.Tag); g(70, 0); g(74, (int)text.verticalMode); }
                else g(73, (int)text.verticalMode);
            }
            else if (mtext != null)
            {
                pt(10, mtext.Loc); g(40, mtext.TextHeight); g(41, mtext.Width); g(71, mtext.Attachment);
                string s = mtext.Contents ?? "";
                while (s.Length > 250) { g(3, s.Substring(0, 250)); s = s.Substring(250); }
                g(1, s); g(50, mtext.Rotation * Deg);
            }
            else if (insert != null)
            {
                g(2, insert.BlockName); pt(10, insert.Pos);
                g(41, insert.ScaleFactor); g(42, insert.ScaleFactor); g(43, insert.ScaleFactor); g(50, insert.Rotation * Deg);
            }
            else if (hatch != null)
            {
                g(10, 0.0); g(20, 0.0); g(30, 0.0); g(210, 0.0); g(220, 0.0); g(230, 1.0);
                g(2, hatch.PatternName); g(70, hatch.PatternName == "SOLID" ? 1 : 0); g(71, 0); g(91, hatch.Loops.Count);
                foreach (var loop in hatch.Loops)
                {
                    g(92, 2); g(72, 1); g(73, 1); g(93, loop.Count);
                    foreach (var v in loop) { g(10, v.Pt.x); g(20, v.Pt.y); g(42, v.Bulge); }
                    g(97, 0);
                }
                g(75, hatch.HatchStyle); g(76, 1); g(98, 0);
            }
            else if (dim != null)
            {
                if (dim.BlockName != "") g(2, dim.BlockName);
                pt(10, dim.P2); pt(11, dim.TextPos); g(70, 1); g(1, dim.DimensionText); pt(13, dim.P1); pt(14, dim.P2);
            }
            foreach (var kv in e.XData)
            {
                g(1001, kv.Key);
                foreach (var v in kv.Value) g(1000, v);
            }
        }

        // ------------------------------------------------------------------ reading
        private sealed class Rec
        {
            public string Type;
            public readonly List<KeyValuePair<int, string>> G = new List<KeyValuePair<int, string>>();
            public string S(int code, string def = "") { foreach (var p in G) if (p.Key == code) return p.Value; return def; }
            public double D(int code, double def = 0)
            {
                double v;
                return double.TryParse(S(code, null), NumberStyles.Float, Inv, out v) ? v : def;
            }
            public int I(int code, int def = 0) { return (int)Math.Round(D(code, def)); }
        }

        public static bool Read(MxDrawDatabase db, string fileName)
        {
            List<KeyValuePair<int, string>> pairs;
            try { pairs = Pairs(fileName); }
            catch (IOException) { return false; }
            catch (UnauthorizedAccessException) { return false; }
            if (pairs == null) return false;

            string section = null;
            MxDrawBlockTableRecord block = null;
            Rec rec = null;
            var entities = new List<KeyValuePair<Rec, MxDrawBlockTableRecord>>();
            Action flush = () =>
            {
                if (rec == null) return;
                if (section == "TABLES" && rec.Type == "LAYER")
                {
                    var l = db.Layers.Add(rec.S(2, "0"));
                    int aci = rec.I(62, 7);
                    l.LayerOff = aci < 0;
                    var c = new MxDrawMcCmColorClass { Index = Math.Abs(aci) };
                    if (rec.S(420, null) != null) { c.Index = -1; c.Rgb = rec.I(420); }
                    l.Color = c;
                    l.IsLocked = (rec.I(70) & 4) != 0;
                }
                else if (section == "TABLES" && rec.Type == "STYLE")
                    db.TextStyles[rec.S(2)] = new[] { rec.S(3), rec.D(41, 1).ToString(Inv) };
                else if (section == "BLOCKS" && rec.Type == "BLOCK")
                {
                    string name = rec.S(2);
                    block = name.Equals("*Model_Space", StringComparison.OrdinalIgnoreCase) ? db.ModelSpace
                        : name.StartsWith("*Paper_Space", StringComparison.OrdinalIgnoreCase) ? null : db.Blocks.Add(name);
                    if (block != null && block != db.ModelSpace) block.Base = MxDrawPoint.Of(rec.D(10), rec.D(20), rec.D(30));
                }
                else if (section == "BLOCKS" && rec.Type == "ENDBLK") block = null;
                else if (section == "BLOCKS" && block != null) entities.Add(new KeyValuePair<Rec, MxDrawBlockTableRecord>(rec, block));
                else if (section == "ENTITIES" && (rec.S(67) != "1")) entities.Add(new KeyValuePair<Rec, MxDrawBlockTableRecord>(rec, db.ModelSpace));
                rec = null;
            };

            for (int i = 0; i < pairs.Count; i++)
            {
                var p = pairs[i];
                if (p.Key == 0)
                {
                    flush();
                    if (p.Value == "SECTION" && i + 1 < pairs.Count) { section = pairs[++i].Value; continue; }
                    if (p.Value == "ENDSEC") { section = null; continue; }
                    if (p.Value == "EOF") break;
                    rec = new Rec { Type = p.Value };
                    continue;
                }
                if (rec != null) rec.G.Add(p);
            }
            flush();

            // POLYLINE records take the VERTEX records that follow them, up to SEQEND
            for (int i = 0; i < entities.Count; i++)
            {
                var r = entities[i].Key;
                MxDrawEntity e;
                if (r.Type == "POLYLINE")
                {
                    var pl = new MxDrawPolyline { IsClosedStatus = (r.I(70) & 1) != 0 };
                    while (i + 1 < entities.Count && entities[i + 1].Key.Type == "VERTEX")
                    {
                        var v = entities[++i].Key;
                        pl.AddVertexAt(MxDrawPoint.Of(v.D(10), v.D(20), v.D(30)), v.D(42), v.D(40), v.D(41));
                    }
                    e = pl;
                }
                else e = Build(r);
                if (e == null) continue;
                Common(r, e);
                entities[i].Value.Append(e);
            }
            return true;
        }

        private static List<KeyValuePair<int, string>> Pairs(string fileName)
        {
            byte[] bytes = File.ReadAllBytes(fileName);
            if (bytes.Length > 22 && Encoding.ASCII.GetString(bytes, 0, 22).StartsWith("AutoCAD Binary DXF", StringComparison.Ordinal)) return null;
            string latin = Encoding.GetEncoding(28591).GetString(bytes);
            Encoding enc = new UTF8Encoding(false);
            int v = latin.IndexOf("$ACADVER", StringComparison.Ordinal);
            string ver = v < 0 ? "" : ValueAfter(latin, v);
            if (string.CompareOrdinal(ver, "AC1021") < 0)
            {
                int cp = latin.IndexOf("$DWGCODEPAGE", StringComparison.Ordinal);
                string page = cp < 0 ? "" : ValueAfter(latin, cp);
                if (page.StartsWith("ANSI_", StringComparison.OrdinalIgnoreCase))
                {
                    try { enc = Encoding.GetEncoding(int.Parse(page.Substring(5), Inv)); }
                    catch (Exception ex) when (ex is ArgumentException || ex is NotSupportedException || ex is FormatException) { }
                }
            }
            string[] lines = enc.GetString(bytes).Replace("\r\n", "\n").Split('\n');
            var pairs = new List<KeyValuePair<int, string>>();
            for (int i = 0; i + 1 < lines.Length; i += 2)
            {
                int code;
                if (!int.TryParse(lines[i].Trim(), NumberStyles.Integer, Inv, out code)) return null;   // not an ASCII DXF file
                pairs.Add(new KeyValuePair<int, string>(code, code == 1 || code == 3 ? lines[i + 1].TrimEnd('\r') : lines[i + 1].Trim()));
            }
            return pairs;
        }

        /// <summary>The value of the group that follows a header variable's name.</summary>
        private static string ValueAfter(string text, int at)
        {
            var rest = text.Substring(at).Replace("\r\n", "\n").Split('\n');
            return rest.Length > 2 ? rest[2].Trim() : "";
        }

        private static MxDrawPoint P(Rec r, int code) { return MxDrawPoint.Of(r.D(code), r.D(code + 10), r.D(code + 20)); }

        private static MxDrawEntity Build(Rec r)
        {
            switch (r.Type)
            {
                case "LINE": return new MxDrawLine { Start = P(r, 10), End = P(r, 11) };
                case "CIRCLE": return new MxDrawCircle { C = P(r, 10), Radius = r.D(40) };
                case "ARC": return new MxDrawArc { C = P(r, 10), Radius = r.D(40), StartAngle = r.D(50) / Deg, EndAngle = r.D(51) / Deg };
                case "ELLIPSE":
                    return new MxDrawEllipse { C = P(r, 10), Major = P(r, 11), RadiusRatio = r.D(40, 1), StartAngle = r.D(41), EndAngle = r.D(42, 2 * Math.PI) };
                case "LWPOLYLINE":
                {
                    var pl = new MxDrawPolyline { IsClosedStatus = (r.I(70) & 1) != 0 };
                    double cw = r.D(43);
                    MxDrawPolyline.Vertex v = null;
                    foreach (var p in r.G)
                    {
                        double d;
                        double.TryParse(p.Value, NumberStyles.Float, Inv, out d);
                        if (p.Key == 10) { v = new MxDrawPolyline.Vertex { Pt = MxDrawPoint.Of(d, 0), StartWidth = cw, EndWidth = cw }; pl.Vertices.Add(v); }
                        else if (v == null) continue;
                        else if (p.Key == 20) v.Pt.y = d;
                        else if (p.Key == 40) v.StartWidth = d;
                        else if (p.Key == 41) v.EndWidth = d;
                        else if (p.Key == 42) v.Bulge = d;
                    }
                    return pl;
                }
                case "TEXT":
                case "ATTDEF":
                {
                    var t = r.Type == "ATTDEF" ? new MxDrawAttributeDefinition { Tag = r.S(2) } : new MxDrawText();
                    t.Pos = P(r, 10); t.Height = r.D(40, 1); t.TextString = r.S(1); t.Rotation = r.D(50) / Deg;
                    t.WidthFactor = r.D(41, 1); t.TextStyle = r.S(7, "Standard");
                    t.horizontalMode = (MCAD_McHorizontalAlignment)Math.Min(2, r.I(72));
                    t.verticalMode = (MCAD_McVerticalAlignment)Math.Min(3, r.I(r.Type == "ATTDEF" ? 74 : 73));
                    if (r.S(11, null) != null) t.Align = P(r, 11);
                    return t;
                }
                case "MTEXT":
                {
                    var sb = new StringBuilder();
                    foreach (var p in r.G) if (p.Key == 3) sb.Append(p.Value);
                    sb.Append(r.S(1));
                    var m = new MxDrawMText { Loc = P(r, 10), TextHeight = r.D(40, 1), Width = r.D(41), Attachment = Math.Max(1, Math.Min(9, r.I(71, 1))), Contents = sb.ToString() };
                    m.Rotation = r.S(50, null) != null ? r.D(50) / Deg : Math.Atan2(r.D(21), r.D(11, 1));
                    return m;
                }
                case "INSERT":
                    return new MxDrawBlockReference { BlockName = r.S(2), Pos = P(r, 10), ScaleFactor = r.D(41, 1), Rotation = r.D(50) / Deg };
                case "DIMENSION":
                    return new MxDrawDimension { BlockName = r.S(2), P1 = P(r, 13), P2 = P(r, 14), TextPos = P(r, 11), DimensionText = r.S(1) };
                case "HATCH":
                    return ReadHatch(r);
                default:
                    return null;
            }
        }

        /// <summary>A hatch's boundary loops: polyline loops, and loops of line and arc edges.</summary>
        private static MxDrawHatch ReadHatch(Rec r)
        {
            var h = new MxDrawHatch { PatternName = r.S(2, "SOLID"), HatchStyle = r.I(75) };
            var g = r.G;
            int i = g.FindIndex(p => p.Key == 91);
            if (i < 0) return h;
            int loops = int.Parse(g[i].Value, Inv);
            i++;
            Func<int, double> D = k => double.Parse(g[k].Value, NumberStyles.Float, Inv);
            for (int l = 0; l < loops && i < g.Count; l++)
            {
                while (i < g.Count && g[i].Key != 92) i++;
                if (i >= g.Count) break;
                int flags = int.Parse(g[i].Value, Inv); i++;
                var loop = new List<MxDrawPolyline.Vertex>();
                if ((flags & 2) != 0)
                {
                    bool bulges = false; int n = 0;
                    for (; i < g.Count && g[i].Key != 93; i++) if (g[i].Key == 72) bulges = g[i].Value.Trim() != "0";
                    if (i < g.Count) { n = int.Parse(g[i].Value, Inv); i++; }
                    for (int k = 0; k < n && i < g.Count; k++)
                    {
                        var v = new MxDrawPolyline.Vertex { Pt = MxDrawPoint.Of(D(i), D(i + 1)) };
                        i += 2;
                        if (bulges && i < g.Count && g[i].Key == 42) { v.Bulge = D(i); i++; }
                        loop.Add(v);
                    }
                }
                else
                {
                    int edges = i < g.Count && g[i].Key == 93 ? int.Parse(g[i++].Value, Inv) : 0;
                    for (int k = 0; k < edges && i < g.Count; k++)
                    {
                        int type = int.Parse(g[i++].Value, Inv);
                        if (type == 1) { loop.Add(new MxDrawPolyline.Vertex { Pt = MxDrawPoint.Of(D(i), D(i + 1)) }); i += 4; }
                        else if (type == 2)
                        {
                            // 10, 20 centre, 40 radius, 50/51 start/end angle, 73 counter-clockwise flag
                            double cx = D(i), cy = D(i + 1), rad = D(i + 2), a0 = D(i + 3) / Deg, a1 = D(i + 4) / Deg;
                            bool ccw = g[i + 5].Value.Trim() != "0";
                            i += 6;
                            double sweep = a1 - a0;
                            while (sweep <= 0) sweep += 2 * Math.PI;
                            double start = ccw ? a0 : -a0;
                            loop.Add(new MxDrawPolyline.Vertex { Pt = MxDrawPoint.Of(cx + rad * Math.Cos(start), cy + rad * Math.Sin(start)), Bulge = Math.Tan(sweep / 4) * (ccw ? 1 : -1) });
                        }
                        else break;   // ellipse and spline edges are passed over, and the rest of the loop with them
                    }
                }
                if (loop.Count > 1) h.Loops.Add(loop);
            }
            return h;
        }

        private static void Common(Rec r, MxDrawEntity e)
        {
            e.layer = r.S(8, "0");
            if (r.S(420, null) != null) e.color = new MxDrawMcCmColorClass { Index = -1, Rgb = r.I(420) };
            else if (r.S(62, null) != null) e.color = new MxDrawMcCmColorClass { Index = Math.Abs(r.I(62)) };
            e.lineType = r.S(6, "ByLayer");
            string app = null;
            foreach (var p in r.G)
            {
                if (p.Key == 1001) { app = p.Value; if (!e.XData.ContainsKey(app)) e.XData[app] = new List<string>(); }
                else if (app != null && p.Key >= 1000 && p.Key <= 1071 && p.Key != 1002) e.XData[app].Add(p.Value);
            }
        }
    }
}
