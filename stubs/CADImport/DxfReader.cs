// Stand-in for the CAD Import .NET library (namespace CADImport): the reader of ASCII DXF files behind
// CADImage.LoadFromFile. It reads the group-code/value pairs and builds the tables (LAYER, STYLE, LTYPE), the blocks
// and the entities: LINE, ARC, CIRCLE, LWPOLYLINE, POLYLINE (2D and 3D; polyface and mesh polylines are left out),
// TEXT, MTEXT, ATTDEF, INSERT with its ATTRIBs, ACAD_PROXY_ENTITY (without its binary graphics). Other entities and
// sections are passed over. The text is decoded as the file says: UTF-8 from AC1021 (2007) on, else the $DWGCODEPAGE
// code page (ANSI_936 = GBK). The \U+XXXX/\M+nXXYY character codes are decoded in names and multiline texts; a
// single-line text keeps them (CADText.UnicodeText decodes them).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;

namespace CADImport
{
    internal partial class DxfReader
    {
        private sealed class Record
        {
            public string Type;
            public readonly List<KeyValuePair<int, string>> Groups = new List<KeyValuePair<int, string>>();

            public string S(int code, string def)
            {
                foreach (var g in Groups) if (g.Key == code) return g.Value;
                return def;
            }

            /// <summary>A name (of a layer, style, block, attribute tag): its character codes decoded.</summary>
            public string N(int code, string def)
            {
                return TextCodes.Decode(S(code, def));
            }

            public double D(int code, double def)
            {
                foreach (var g in Groups) if (g.Key == code) return Num(g.Value, def);
                return def;
            }

            public int I(int code, int def)
            {
                return (int)D(code, def);
            }

            public DPoint P(int code)
            {
                return new DPoint(D(code, 0.0), D(code + 10, 0.0), D(code + 20, 0.0));
            }

            public bool Has(int code)
            {
                foreach (var g in Groups) if (g.Key == code) return true;
                return false;
            }
        }

        private readonly CADImage image;
        private readonly CADConverter conv;
        private readonly List<int> codes = new List<int>();
        private readonly List<string> values = new List<string>();
        private readonly Dictionary<ulong, CADStyle> stylesByHandle = new Dictionary<ulong, CADStyle>();
        private int pos;

        public DxfReader(CADImage image)
        {
            this.image = image;
            conv = image.Converter;
        }

        public void Read(byte[] bytes)
        {
            if (bytes.Length >= 18 && Encoding.ASCII.GetString(bytes, 0, 18) == "AutoCAD Binary DXF")
            {
                throw new NotSupportedException("Binary DXF is not read: save the drawing as ASCII DXF.");
            }
            Split(Detect(bytes).GetString(bytes));
            while (pos < codes.Count)
            {
                if (codes[pos] == 0 && Value(pos) == "SECTION" && pos + 1 < codes.Count)
                {
                    string name = Value(pos + 1);
                    pos += 2;
                    if (name == "TABLES") ReadTables();
                    else if (name == "BLOCKS") ReadBlocks();
                    else if (name == "ENTITIES") ReadEntities(e => (e.PaperSpace ? image.PaperLayout : image.ModelLayout).Entities.Add(e));
                    continue;
                }
                if (codes[pos] == 0 && Value(pos) == "EOF") break;
                pos++;
            }
            foreach (CADBlock block in conv.Blocks) Resolve(block.Entities);
            Resolve(image.ModelLayout.Entities);
            Resolve(image.PaperLayout.Entities);
            foreach (CADLineType lt in conv.LineTypes)
            {
                foreach (LTypeElementStruct el in lt.Lines.Elements)
                {
                    CADStyle style;
                    if (el.StyleHandle != 0 && stylesByHandle.TryGetValue(el.StyleHandle, out style)) el.Style = style;
                }
                lt.Lines.Loaded(conv);
            }
        }

        private void Resolve(IEnumerable<CADEntity> entities)
        {
            foreach (CADEntity e in entities)
            {
                CADInsert insert = e as CADInsert;
                if (insert != null) insert.Block = conv.BlockByName(insert.BlockName);
            }
        }

        private static Encoding Detect(byte[] bytes)
        {
            string head = Encoding.GetEncoding(28591).GetString(bytes, 0, Math.Min(bytes.Length, 1 << 18));
            Match ver = Regex.Match(head, @"\$ACADVER\s*\r?\n\s*1\s*\r?\n\s*AC(\d+)");
            if (ver.Success && int.Parse(ver.Groups[1].Value, CultureInfo.InvariantCulture) >= 1021) return new UTF8Encoding(false);
            Match cp = Regex.Match(head, @"\$DWGCODEPAGE\s*\r?\n\s*3\s*\r?\n\s*ANSI_(\d+)", RegexOptions.IgnoreCase);
            if (cp.Success)
            {
                try
                {
                    return Encoding.GetEncoding(int.Parse(cp.Groups[1].Value, CultureInfo.InvariantCulture));
                }
                catch (Exception)
                {
                    // a code page this runtime lacks: the checks below decide
                }
            }
            try
            {
                new UTF8Encoding(false, true).GetString(bytes);
                return new UTF8Encoding(false);
            }
            catch (DecoderFallbackException)
            {
                return Encoding.Default;
            }
        }

        private void Split(string text)
        {
            if (text.Length > 0 && text[0] == '\uFEFF') text = text.Substring(1);
            string[] lines = text.Split(new[] { "\r\n", "\n", "\r" }, StringSplitOptions.None);
            for (int i = 0; i + 1 < lines.Length; i += 2)
            {
                int code;
                if (!int.TryParse(lines[i].Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, out code))
                {
                    if (lines[i].Trim().Length == 0 && i + 1 >= lines.Length - 1) break;
                    throw new InvalidDataException("Not an ASCII DXF file: line " + (i + 1) + " holds no group code.");
                }
                codes.Add(code);
                values.Add(lines[i + 1]);
            }
        }

        private string Value(int i)
        {
            return values[i].Trim();
        }

        internal static double Num(string s, double def)
        {
            double d;
            return double.TryParse(s.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, out d) ? d : def;
        }

        private static ulong Hex(string s)
        {
            ulong h;
            return ulong.TryParse(s.Trim(), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out h) ? h : 0;
        }

        /// <summary>The record that starts at pos (a code 0 pair), up to the next code 0; pos moves past it.</summary>
        private Record Next()
        {
            Record r = new Record { Type = Value(pos) };
            pos++;
            while (pos < codes.Count && codes[pos] != 0)
            {
                r.Groups.Add(new KeyValuePair<int, string>(codes[pos], values[pos]));
                pos++;
            }
            return r;
        }

        private bool At(string type)
        {
            return pos < codes.Count && codes[pos] == 0 && Value(pos) == type;
        }

        private void ReadTables()
        {
            while (pos < codes.Count && !At("ENDSEC") && !At("EOF"))
            {
                if (codes[pos] != 0)
                {
                    pos++;
                    continue;
                }
                Record r = Next();
                switch (r.Type)
                {
                    case "LAYER":
                        if (r.N(2, "").Length > 0)
                        {
                            conv.AddLayer(new CADLayer { Name = r.N(2, ""), Color = r.I(62, 7), Flags = r.I(70, 0), LineTypeName = r.N(6, "Continuous") });
                        }
                        break;
                    case "STYLE":
                        if (r.N(2, "").Length > 0)
                        {
                            CADStyle style = new CADStyle
                            {
                                Name = r.N(2, ""), PrimaryFont = r.S(3, ""), BigFont = r.S(4, ""), Flags = r.I(70, 0),
                                FixedHeight = r.D(40, 0.0), WidthFactor = r.D(41, 1.0), Oblique = r.D(50, 0.0), Handle = Hex(r.S(5, "0"))
                            };
                            conv.AddStyle(style);
                            if (style.Handle != 0) stylesByHandle[style.Handle] = style;
                        }
                        break;
                    case "LTYPE":
                        if (r.N(2, "").Length > 0) conv.LineTypes.Add(LineType(r));
                        break;
                }
            }
        }

        private static CADLineType LineType(Record r)
        {
            CADLineType lt = new CADLineType { Name = r.N(2, ""), Description = r.S(3, "") };
            LTypeElementStruct el = null;
            foreach (var g in r.Groups)
            {
                if (g.Key == 49)
                {
                    el = new LTypeElementStruct(1.0) { Dash = Num(g.Value, 0.0) };
                    lt.Lines.Add(el);
                    continue;
                }
                if (el == null) continue;
                switch (g.Key)
                {
                    case 74: el.ComplexType = (byte)Num(g.Value, 0); break;
                    case 75: el.ShapeNumber = (ushort)Num(g.Value, 0); break;
                    case 340: el.StyleHandle = Hex(g.Value); break;
                    case 46: el.Scale = Num(g.Value, 1.0); break;
                    case 50: el.Rotation = Num(g.Value, 0.0); break;
                    case 44: el.XOffset = Num(g.Value, 0.0); break;
                    case 45: el.YOffset = Num(g.Value, 0.0); break;
                    case 9: el.Text = g.Value; break;
                }
            }
            return lt;
        }

        private void ReadBlocks()
        {
            while (pos < codes.Count && !At("ENDSEC") && !At("EOF"))
            {
                if (!At("BLOCK"))
                {
                    pos++;
                    continue;
                }
                Record r = Next();
                CADBlock block = new CADBlock { Name = r.N(2, ""), Flags = r.I(70, 0), Point = r.P(10) };
                Common(r, block);
                ReadEntities(e => block.Entities.Add(e));
                if (At("ENDBLK")) Next();
                string name = block.Name.ToUpperInvariant();
                // the layout blocks: the model space's entities and the current paper space's come in ENTITIES
                if (name.Length == 0 || name.StartsWith("*MODEL_SPACE") || name.StartsWith("*PAPER_SPACE")) continue;
                conv.AddBlock(block);
            }
        }

        /// <summary>Reads entities up to ENDBLK, ENDSEC or EOF (not consumed).</summary>
        private void ReadEntities(Action<CADEntity> add)
        {
            while (pos < codes.Count && !At("ENDBLK") && !At("ENDSEC") && !At("EOF"))
            {
                if (codes[pos] != 0)
                {
                    pos++;
                    continue;
                }
                Record r = Next();
                CADEntity e = Build(r);
                if (r.Type == "INSERT")
                {
                    while (At("ATTRIB")) e.Entities.Add(Build(Next()));
                    if (At("SEQEND")) Next();
                }
                else if (r.Type == "POLYLINE")
                {
                    while (At("VERTEX"))
                    {
                        Record v = Next();
                        if ((v.I(70, 0) & (16 | 128)) == 0) e.Entities.Add(Build(v));
                    }
                    if (At("SEQEND")) Next();
                    if ((((CADPolyLine)e).Flags & (16 | 64)) != 0) e = null;
                }
                if (e != null) add(e);
            }
        }

        private CADEntity Build(Record r)
        {
            CADEntity e;
            switch (r.Type)
            {
                case "LINE":
                    e = new CADLine { Point = r.P(10), Point1 = r.P(11) };
                    break;
                case "CIRCLE":
                    e = new CADCircle { Point = r.P(10), Radius = r.D(40, 0.0) };
                    break;
                case "ARC":
                    e = new CADArc { Point = r.P(10), Radius = r.D(40, 0.0), StartAngle = r.D(50, 0.0), EndAngle = r.D(51, 0.0) };
                    break;
                case "LWPOLYLINE":
                    e = LwPolyline(r);
                    break;
                case "POLYLINE":
                    e = new CADPolyLine { Flags = r.I(70, 0), Elevation = r.D(30, 0.0) };
                    break;
                case "VERTEX":
                    e = new CADVertex { Point = r.P(10), Bulge = r.D(42, 0.0) };
                    break;
                case "TEXT":
                    e = Text(new CADText(), r, 73);
                    break;
                case "ATTDEF":
                    CADAttdef def = (CADAttdef)Text(new CADAttdef(), r, 74);
                    def.Tag = r.N(2, "");
                    def.Prompt = r.N(3, "");
                    def.Flags = r.I(70, 0);
                    e = def;
                    break;
                case "ATTRIB":
                    CADAttrib att = (CADAttrib)Text(new CADAttrib(), r, 74);
                    att.Tag = r.N(2, "");
                    att.Flags = r.I(70, 0);
                    e = att;
                    break;
                case "MTEXT":
                    e = MText(r);
                    break;
                case "INSERT":
                    e = new CADInsert
                    {
                        BlockName = r.N(2, ""), Point = r.P(10), Angle = r.D(50, 0.0),
                        Scale = new DPoint(r.D(41, 1.0), r.D(42, 1.0), r.D(43, 1.0))
                    };
                    break;
                case "ACAD_PROXY_ENTITY":
                    e = new CADProxy();
                    break;
                default:
                    return null;
            }
            Common(r, e);
            return e;
        }

        private void Common(Record r, CADEntity e)
        {
            e.Layer = conv.LayerByName(r.N(8, "0"));
            e.Color = r.I(62, 256);
            e.LineTypeName = r.Has(6) ? r.N(6, null) : null;
            e.PaperSpace = r.I(67, 0) == 1;
            if (r.Has(210)) e.Extrusion = r.P(210);
            CADPenLine pen = e as CADPenLine;
            if (pen != null) pen.ZThick = r.D(39, 0.0);
        }

        private static CADLWPolyLine LwPolyline(Record r)
        {
            CADLWPolyLine pl = new CADLWPolyLine { Flags = r.I(70, 0), Elevation = r.D(38, 0.0) };
            CADVertex v = null;
            foreach (var g in r.Groups)
            {
                switch (g.Key)
                {
                    case 10:
                        v = new CADVertex { Point = new DPoint(Num(g.Value, 0.0), 0.0, pl.Elevation) };
                        pl.Entities.Add(v);
                        break;
                    case 20:
                        if (v != null) v.Point = new DPoint(v.Point.X, Num(g.Value, 0.0), v.Point.Z);
                        break;
                    case 42:
                        if (v != null) v.Bulge = Num(g.Value, 0.0);
                        break;
                }
            }
            return pl;
        }

        private CADText Text(CADText t, Record r, int vAlignCode)
        {
            t.Point = r.P(10);
            t.Point1 = r.P(11);
            t.Height = r.D(40, 0.0);
            t.Text = r.S(1, "");
            t.Rotation = (float)r.D(50, 0.0);
            t.XScale = r.D(41, 1.0);
            t.Oblique = r.D(51, 0.0);
            t.Style = conv.StyleByName(r.N(7, "Standard"));
            t.HAlign = r.I(72, 0);
            t.VAlign = r.I(vAlignCode, 0);
            return t;
        }

        private CADMText MText(Record r)
        {
            StringBuilder sb = new StringBuilder();
            foreach (var g in r.Groups) if (g.Key == 3) sb.Append(g.Value);
            sb.Append(r.S(1, ""));
            CADMText m = new CADMText
            {
                Point = r.P(10), Height = r.D(40, 0.0), RefWidth = r.D(41, 0.0), Attachment = r.I(71, 1),
                Text = TextCodes.Decode(sb.ToString()), Style = conv.StyleByName(r.N(7, "Standard"))
            };
            if (m.Attachment < 1 || m.Attachment > 9) m.Attachment = 1;
            if (r.Has(11)) m.Angle = Math.Atan2(r.D(21, 0.0), r.D(11, 1.0)) * 180.0 / Math.PI;
            else m.Angle = r.D(50, 0.0) * 180.0 / Math.PI;
            return m;
        }
    }
}
