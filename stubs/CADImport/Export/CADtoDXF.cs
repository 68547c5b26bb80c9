// Stand-in for the CAD Import .NET library (namespace CADImport.Export): saving a loaded drawing as ASCII DXF, as
// 072/074 DwgToDXFClass call it. It writes a DXF 2000 file (AC1015) of what the image holds: the layer, text style and
// line type tables, the blocks, and the entities (LINE, ARC, CIRCLE, LWPOLYLINE for 2D polylines, POLYLINE for 3D
// ones, TEXT, MTEXT, ATTDEF, INSERT with its ATTRIBs). Proxy entities are left out (their data is not held). Characters
// beyond ASCII are written as \U+XXXX codes, so the file is plain ASCII and reads the same in any code page.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;

namespace CADImport.Export
{
    /// <summary>Saves a drawing to a file.</summary>
    public abstract partial class CADExport
    {
        protected CADExport(CADImage image)
        {
            Image = image;
        }

        protected CADImage Image { get; private set; }

        public void SaveToFile(string fileName)
        {
            using (StreamWriter w = new StreamWriter(fileName, false, new ASCIIEncoding()))
            {
                Write(w);
            }
        }

        protected abstract void Write(TextWriter writer);
    }
}

namespace CADImport.Export.DirectCADtoDXF
{
    public partial class CADtoDXF : CADExport
    {
        private TextWriter w;
        private ulong next;
        private readonly Dictionary<string, ulong> blockRecords = new Dictionary<string, ulong>(StringComparer.OrdinalIgnoreCase);
        private readonly Dictionary<CADStyle, ulong> styleHandles = new Dictionary<CADStyle, ulong>();

        public CADtoDXF(CADImage image) : base(image)
        {
        }

        protected override void Write(TextWriter writer)
        {
            // the body is written first: the header names the next free handle ($HANDSEED)
            StringWriter body = new StringWriter(CultureInfo.InvariantCulture);
            w = body;
            next = 0x20;   // below 0x20: the fixed handles of the tables, dictionaries and records written here
            const ulong brT = 0x1, layerT = 0x2, styleT = 0x3, ltypeT = 0x5, viewT = 0x6, ucsT = 0x7, vportT = 0x8, appidT = 0x9, dimT = 0xA;
            CADConverter c = Image.Converter;
            List<CADBlock> blocks = new List<CADBlock>();
            foreach (CADBlock b in c.Blocks) if (!string.IsNullOrEmpty(b.Name)) blocks.Add(b);
            blockRecords["*Model_Space"] = 0x1F;
            blockRecords["*Paper_Space"] = 0x1B;
            foreach (CADBlock b in blocks) blockRecords[b.Name] = next++;
            foreach (CADStyle s in c.Styles) styleHandles[s] = next++;

            Section("TABLES");
            Table("VPORT", vportT); EndTable();

            List<CADLineType> ltypes = new List<CADLineType>();
            foreach (CADLineType lt in c.LineTypes)
            {
                string n = lt.Name.ToUpperInvariant();
                if (n != "BYBLOCK" && n != "BYLAYER" && n != "CONTINUOUS") ltypes.Add(lt);
            }
            Table("LTYPE", ltypeT, ltypes.Count + 3);
            LType("ByBlock", "", null, 0x14, ltypeT);
            LType("ByLayer", "", null, 0x15, ltypeT);
            LType("Continuous", "Solid line", null, 0x16, ltypeT);
            foreach (CADLineType lt in ltypes) LType(lt.Name, lt.Description, lt.Lines, next++, ltypeT);
            EndTable();

            List<CADLayer> layers = new List<CADLayer>(c.Layers);
            if (!layers.Exists(l => l.Name == "0")) layers.Insert(0, new CADLayer { Name = "0" });
            Table("LAYER", layerT, layers.Count);
            foreach (CADLayer l in layers)
            {
                Record("LAYER", next++, layerT, "AcDbLayerTableRecord");
                Pair(2, l.Name); Pair(70, l.Flags); Pair(62, l.Color); Pair(6, l.LineTypeName ?? "Continuous");
            }
            EndTable();

            bool standard = c.StyleByName("Standard") == null;
            Table("STYLE", styleT, c.Styles.Count + (standard ? 1 : 0));
            if (standard) Style(new CADStyle { Name = "Standard", PrimaryFont = "txt" }, next++, styleT);
            foreach (CADStyle s in c.Styles) Style(s, styleHandles[s], styleT);
            EndTable();

            Table("VIEW", viewT); EndTable();
            Table("UCS", ucsT); EndTable();
            Table("APPID", appidT, 1);
            Record("APPID", 0x12, appidT, "AcDbRegAppTableRecord"); Pair(2, "ACAD"); Pair(70, 0);
            EndTable();
            Table("DIMSTYLE", dimT); Pair(100, "AcDbDimStyleTable"); EndTable();

            Table("BLOCK_RECORD", brT, blockRecords.Count);
            foreach (var br in blockRecords)
            {
                Record("BLOCK_RECORD", br.Value, brT, "AcDbBlockTableRecord");
                Pair(2, br.Key);
            }
            EndTable();
            EndSection();

            Section("BLOCKS");
            Block("*Model_Space", new DPoint(0, 0, 0), 0, null);
            Block("*Paper_Space", new DPoint(0, 0, 0), 0, null);
            foreach (CADBlock b in blocks) Block(b.Name, b.Point, b.Flags, b.Entities);
            EndSection();

            Section("ENTITIES");
            foreach (CADEntity e in Image.ModelLayout.Entities) Entity(e, blockRecords["*Model_Space"]);
            foreach (CADEntity e in Image.PaperLayout.Entities) Entity(e, blockRecords["*Paper_Space"]);
            EndSection();

            Section("OBJECTS");
            Pair(0, "DICTIONARY"); Pair(5, "C"); Pair(330, "0"); Pair(100, "AcDbDictionary"); Pair(281, 1);
            Pair(3, "ACAD_GROUP"); Pair(350, "D");
            Pair(0, "DICTIONARY"); Pair(5, "D"); Pair(330, "C"); Pair(100, "AcDbDictionary"); Pair(281, 1);
            EndSection();
            Pair(0, "EOF");

            w = writer;
            DRect ext = Image.ModelLayout.Box;
            if (DRect.IsBadRect(ext)) ext = new DRect(0, 0, 0, 0, 0, 0);
            Section("HEADER");
            Pair(9, "$ACADVER"); Pair(1, "AC1015");
            Pair(9, "$DWGCODEPAGE"); Pair(3, "ANSI_1252");
            Pair(9, "$INSBASE"); Point(10, 0, 0, 0);
            Pair(9, "$EXTMIN"); Point(10, ext.left, ext.bottom, ext.z1);
            Pair(9, "$EXTMAX"); Point(10, ext.right, ext.top, ext.z2);
            Pair(9, "$HANDSEED"); Pair(5, H(next));
            EndSection();
            w.Write(body.ToString());
            w.Flush();
        }

        private void Block(string name, DPoint basePoint, int flags, IEnumerable<CADEntity> entities)
        {
            ulong owner = blockRecords[name];
            Pair(0, "BLOCK"); Pair(5, H(next++)); Pair(330, H(owner));
            Pair(100, "AcDbEntity"); Pair(8, "0"); Pair(100, "AcDbBlockBegin");
            Pair(2, name); Pair(70, flags); Point(10, basePoint); Pair(3, name); Pair(1, "");
            if (entities != null) foreach (CADEntity e in entities) Entity(e, owner);
            Pair(0, "ENDBLK"); Pair(5, H(next++)); Pair(330, H(owner));
            Pair(100, "AcDbEntity"); Pair(8, "0"); Pair(100, "AcDbBlockEnd");
        }

        private void Entity(CADEntity e, ulong owner)
        {
            if (e is CADAttrib) { Text("ATTRIB", (CADText)e, owner); return; }
            if (e is CADAttdef) { Text("ATTDEF", (CADText)e, owner); return; }
            if (e is CADShape) return;   // a shape names its glyph by shape name, which is not held
            if (e is CADText) { Text("TEXT", (CADText)e, owner); return; }
            if (e is CADArc)
            {
                CADArc a = (CADArc)e;
                Head("ARC", e, owner, "AcDbCircle"); Thick(a); Point(10, a.Point); Real(40, a.Radius); Ocs(e);
                Pair(100, "AcDbArc"); Real(50, a.StartAngle); Real(51, a.EndAngle);
                return;
            }
            if (e is CADCircle)
            {
                CADCircle ci = (CADCircle)e;
                Head("CIRCLE", e, owner, "AcDbCircle"); Thick(ci); Point(10, ci.Point); Real(40, ci.Radius); Ocs(e);
                return;
            }
            if (e is CADLine)
            {
                CADLine l = (CADLine)e;
                Head("LINE", e, owner, "AcDbLine"); Thick(l); Point(10, l.Point); Point(11, l.Point1); Ocs(e);
                return;
            }
            if (e is CADPolyLine) { Polyline((CADPolyLine)e, owner); return; }
            if (e is CADMText) { MText((CADMText)e, owner); return; }
            if (e is CADInsert) { Insert((CADInsert)e, owner); return; }
        }

        private void Polyline(CADPolyLine p, ulong owner)
        {
            List<CADVertex> vs = new List<CADVertex>();
            foreach (CADEntity v in p.Entities) if (v is CADVertex) vs.Add((CADVertex)v);
            if ((p.Flags & 8) == 0)
            {
                Head("LWPOLYLINE", p, owner, "AcDbPolyline");
                Pair(90, vs.Count); Pair(70, p.Flags & 0x81);
                double elevation = vs.Count > 0 ? vs[0].Point.Z : p.Elevation;
                if (elevation != 0) Real(38, elevation);
                Thick(p);
                foreach (CADVertex v in vs)
                {
                    Real(10, v.Point.X); Real(20, v.Point.Y);
                    if (v.Bulge != 0) Real(42, v.Bulge);
                }
                Ocs(p);
                return;
            }
            Head("POLYLINE", p, owner, "AcDb3dPolyline");
            Pair(66, 1); Point(10, new DPoint(0, 0, 0)); Pair(70, p.Flags);
            foreach (CADVertex v in vs)
            {
                Head("VERTEX", v, owner, "AcDbVertex"); Pair(100, "AcDb3dPolylineVertex");
                Point(10, v.Point); Pair(70, 32);
            }
            Seqend(p, owner);
        }

        private void Text(string type, CADText t, ulong owner)
        {
            Head(type, t, owner, "AcDbText");
            Point(10, t.Point); Real(40, t.Height); Pair(1, t.Text);
            if (t.Rotation != 0) Real(50, t.Rotation);
            if (t.XScale != 1.0) Real(41, t.XScale);
            if (t.Oblique != 0) Real(51, t.Oblique);
            Pair(7, t.Style != null ? t.Style.Name : "Standard");
            if (t.HAlign != 0) Pair(72, t.HAlign);
            if (t.HAlign != 0 || t.VAlign != 0) Point(11, t.Point1);
            Ocs(t);
            CADAttdef a = t as CADAttdef;
            if (a == null)
            {
                Pair(100, "AcDbText");
                if (t.VAlign != 0) Pair(73, t.VAlign);
                return;
            }
            if (type == "ATTDEF")
            {
                Pair(100, "AcDbAttributeDefinition"); Pair(3, a.Prompt);
            }
            else
            {
                Pair(100, "AcDbAttribute");
            }
            Pair(2, a.Tag); Pair(70, a.Flags);
            if (t.VAlign != 0) Pair(74, t.VAlign);
        }

        private void MText(CADMText m, ulong owner)
        {
            Head("MTEXT", m, owner, "AcDbMText");
            Point(10, m.Point); Real(40, m.Height); Real(41, m.RefWidth); Pair(71, m.Attachment); Pair(72, 1);
            // chunks of at most 250 characters, none cut inside a \U+XXXX code
            string s = Escape(m.Text);
            int i = 0;
            while (s.Length - i > 250)
            {
                int cut = i + 250;
                for (int k = cut - 1; k > i && k > cut - 7; k--)
                {
                    if (s[k] == '\\' && string.CompareOrdinal(s, k, "\\U+", 0, 3) == 0) { cut = k; break; }
                }
                Pair(3, s.Substring(i, cut - i));
                i = cut;
            }
            Pair(1, s.Substring(i));
            Pair(7, m.Style != null ? m.Style.Name : "Standard");
            Ocs(m);
            double a = m.Angle * Math.PI / 180.0;
            Point(11, new DPoint(Math.Cos(a), Math.Sin(a), 0));
        }

        private void Insert(CADInsert ins, ulong owner)
        {
            string name = ins.Block != null ? ins.Block.Name : ins.BlockName;
            if (string.IsNullOrEmpty(name) || !blockRecords.ContainsKey(name)) return;   // an insert of a block the drawing lacks
            Head("INSERT", ins, owner, "AcDbBlockReference");
            bool attribs = ins.HasEntities;
            if (attribs) Pair(66, 1);
            Pair(2, name); Point(10, ins.Point);
            if (ins.Scale.X != 1.0) Real(41, ins.Scale.X);
            if (ins.Scale.Y != 1.0) Real(42, ins.Scale.Y);
            if (ins.Scale.Z != 1.0) Real(43, ins.Scale.Z);
            if (ins.Angle != 0) Real(50, ins.Angle);
            Ocs(ins);
            if (!attribs) return;
            foreach (CADEntity e in ins.Entities)
            {
                if (e is CADAttrib) Text("ATTRIB", (CADText)e, owner);
            }
            Seqend(ins, owner);
        }

        private void Seqend(CADEntity e, ulong owner)
        {
            Pair(0, "SEQEND"); Pair(5, H(next++)); Pair(330, H(owner)); Pair(100, "AcDbEntity");
            Pair(8, e.Layer != null ? e.Layer.Name : "0");
        }

        private void Head(string type, CADEntity e, ulong owner, string subclass)
        {
            Pair(0, type); Pair(5, H(next++)); Pair(330, H(owner)); Pair(100, "AcDbEntity");
            if (e.PaperSpace) Pair(67, 1);
            Pair(8, e.Layer != null ? e.Layer.Name : "0");
            if (e.LineTypeName != null) Pair(6, e.LineTypeName);
            if (e.Color != 256) Pair(62, e.Color);
            Pair(100, subclass);
        }

        private void Thick(CADPenLine p)
        {
            if (p.ZThick != 0) Real(39, p.ZThick);
        }

        private void Ocs(CADEntity e)
        {
            if (e.Extrusion != new DPoint(0, 0, 1)) Point(210, e.Extrusion);
        }

        private void Table(string name, ulong handle, int count = 0)
        {
            Pair(0, "TABLE"); Pair(2, name); Pair(5, H(handle)); Pair(330, "0"); Pair(100, "AcDbSymbolTable"); Pair(70, count);
        }

        private void EndTable()
        {
            Pair(0, "ENDTAB");
        }

        private void Record(string type, ulong handle, ulong table, string subclass)
        {
            Pair(0, type); Pair(5, H(handle)); Pair(330, H(table)); Pair(100, "AcDbSymbolTableRecord"); Pair(100, subclass);
        }

        private void LType(string name, string description, SGLines lines, ulong handle, ulong table)
        {
            Record("LTYPE", handle, table, "AcDbLinetypeTableRecord");
            Pair(2, name); Pair(70, 0); Pair(3, description); Pair(72, 65);
            int n = lines != null ? lines.Elements.Count : 0;
            double total = 0;
            for (int i = 0; i < n; i++) total += Math.Abs(lines.Elements[i].Dash);
            Pair(73, n); Real(40, total);
            for (int i = 0; i < n; i++)
            {
                LTypeElementStruct el = lines.Elements[i];
                Real(49, el.Dash); Pair(74, el.ComplexType);
                if (el.ComplexType == 0) continue;
                Pair(75, el.ShapeNumber);
                ulong style;
                if (el.Style != null && styleHandles.TryGetValue(el.Style, out style)) Pair(340, H(style));
                Real(46, el.Scale); Real(50, el.Rotation); Real(44, el.XOffset); Real(45, el.YOffset);
                if ((el.ComplexType & 2) != 0) Pair(9, el.Text);
            }
        }

        private void Style(CADStyle s, ulong handle, ulong table)
        {
            Record("STYLE", handle, table, "AcDbTextStyleTableRecord");
            Pair(2, s.Name); Pair(70, s.Flags); Real(40, s.FixedHeight); Real(41, s.WidthFactor); Real(50, s.Oblique);
            Pair(71, 0); Real(42, 2.5); Pair(3, s.PrimaryFont ?? ""); Pair(4, s.BigFont ?? "");
        }

        private void Section(string name)
        {
            Pair(0, "SECTION"); Pair(2, name);
        }

        private void EndSection()
        {
            Pair(0, "ENDSEC");
        }

        private void Point(int code, DPoint p)
        {
            Point(code, p.X, p.Y, p.Z);
        }

        private void Point(int code, double x, double y, double z)
        {
            Real(code, x); Real(code + 10, y); Real(code + 20, z);
        }

        private void Real(int code, double value)
        {
            Pair(code, value.ToString("R", CultureInfo.InvariantCulture));
        }

        private void Pair(int code, int value)
        {
            Pair(code, value.ToString(CultureInfo.InvariantCulture));
        }

        private void Pair(int code, string value)
        {
            w.Write(code.ToString(CultureInfo.InvariantCulture).PadLeft(3));
            w.Write("\r\n");
            w.Write(Escape(value));
            w.Write("\r\n");
        }

        private static string H(ulong handle)
        {
            return handle.ToString("X", CultureInfo.InvariantCulture);
        }

        /// <summary>Line breaks dropped (a value is one line), characters beyond ASCII as \U+XXXX.</summary>
        private static string Escape(string s)
        {
            if (string.IsNullOrEmpty(s)) return string.Empty;
            StringBuilder sb = new StringBuilder(s.Length);
            foreach (char ch in s)
            {
                if (ch == '\r' || ch == '\n') continue;
                if (ch > 0x7E) sb.Append("\\U+").Append(((int)ch).ToString("X4", CultureInfo.InvariantCulture));
                else sb.Append(ch);
            }
            return sb.ToString();
        }
    }
}
