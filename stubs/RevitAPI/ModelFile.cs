// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// The stand-in's model file: a small XML format that Application.OpenDocumentFile reads and Document.Save/SaveAs
// write, so that a user can give a job a model and read what it changed. Lengths are millimetres, angles degrees,
// points "x,y,z". Ids are kept as written; references between elements are by id.
//
//   <Model version="2019">                                      the Revit version it was saved in
//     <ProjectInfo id="1" uniqueId="..."/>
//     <Schema guid="..." name="..."> <Field name="..." container="Simple|Array|Map" type="System.String" key="System.String"/> </Schema>
//     <Level id="2" name="F1" elevation="0"/>
//     <Grid id="3" name="A" from="0,0,0" to="9000,0,0" [through="x,y,z" for an arc] bottom="0" top="3000"/>
//     <WallType id="4" name="200" width="200"/>
//     <Wall id="5" type="4" baseLevel="2" baseOffset="0" topLevel="6" topOffset="0" height="3000"> CURVE </Wall>
//     <FloorType id="7" name="120" thickness="120"/>
//     <Floor id="8" type="7" level="2" offset="0"> CURVE CURVE ... (a closed outline) </Floor>
//     <Family id="9" name="..." category="OST_StructuralColumns">
//       <Symbol id="10" name="500x500"> <Param name="b" type="Length" value="500"/> <Param name="h" type="Length" value="500"/> </Symbol>
//     </Family>
//     <Column id="11" symbol="10" at="0,0,0" rotation="0" baseLevel="2" baseOffset="0" topLevel="6" topOffset="0"/>
//     <Beam id="12" symbol="13" level="6" from="0,0,3000" to="6000,0,3000"/>
//     <FamilyInstance id="14" symbol="15" level="2" at="1000,1000,0" rotation="0" [view="40"]/>   view: the view that owns it
//     <Room id="16" name="..." number="101" level="2"> CURVE ... </Room>
//     <WallFoundationType id="17" name="..." width="600" thickness="300"/>   <WallFoundation id="18" type="17" wall="5"/>
//     <Pipe id="19" level="2" from="..." to="..." diameter="100"/>   <Duct id="20" level="2" from to width="400" height="200"/>
//     <TextNoteType id="21" name="..."/>   <ViewPlan id="22" name="..." level="2" [type="25"]/>   <TextNote id="23" type="21" view="22" at="..." text="..."/>
//     <DataStorage id="24" name="..."/>   <ViewFamilyType id="25" name="..." family="FloorPlan"/>
//     <FilledRegionType id="26" name="..."/>                      a filled region type (its parameters as <Param>)
//     <DimensionType id="27" name="..." family="线性尺寸标注样式"/>   a dimension type of that system family (its parameters as <Param>)
//     <PipeSegment id="28" name="..."> <Size nominal="50" inner="47" outer="53"/> </PipeSegment>   <PipingSystemType id="29" name="..."/>
//     <PipeType id="30" name="..." segment="28" minSize="15" maxSize="300"/>   its segment rule, for the sizes from minSize to maxSize
//     <CableTrayType id="31" name="..."/>   <CableTray id="32" type="31" level="2" from to width="200" height="100"/>
//     <Join a="5" b="11"/>                                        a geometry join
//     <ViewSheet id="40" .../>  <DetailLine id="41" view="22" .../>   sheets and detail lines: ModelFile.Sheets.cs
//   </Model>
// CURVE is <Line from="..." to="..."/> or <Arc from="..." to="..." through="..."/>. Any element may hold
//   <Param name="..." type="Text|Integer|Number|Length|Area|Volume|Angle|YesNo|ElementId" value="..."/>  (the program's
//   own parameters, shared="true" for a shared one; or builtIn="WALL_USER_HEIGHT_PARAM" instead of name= for a built-in one) and
//   <Entity schema="guid"> <Value field="f">text</Value> <Item field="m" key="k">text</Item> <Element field="a">text</Element> </Entity>.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.ExtensibleStorage;
using Autodesk.Revit.DB.Mechanical;
using Autodesk.Revit.DB.Plumbing;
using Autodesk.Revit.DB.Structure;

namespace Autodesk.Revit.DB
{
    internal static partial class ModelFile
    {
        private const double Mm = 304.8;
        private static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        internal static string ReadVersion(string path) => (string)XDocument.Load(path).Root.Attribute("version") ?? "";

        // ---------------------------------------------------------------- reading
        internal static void Read(Document doc, string path)
        {
            var root = XDocument.Load(path).Root;
            if (root?.Name != "Model") throw new Exceptions.InvalidOperationException("Not a model file: " + path);
            var all = root.Elements().ToList();
            foreach (var x in all.Where(x => x.Name == "Schema")) ReadSchema(x);
            // types and levels first: instances are made from their types
            foreach (var x in all.Where(x => IsTypeTag(x.Name.LocalName))) ReadOne(doc, x);
            foreach (var x in all.Where(x => x.Name != "Schema" && x.Name != "Join" && !IsTypeTag(x.Name.LocalName))) ReadOne(doc, x);
            foreach (var x in all.Where(x => x.Name == "Join")) doc.Joins.Add(Document.JoinKey(Int(x, "a"), Int(x, "b")));
            doc.IsModified = false;
        }

        private static bool IsTypeTag(string tag) =>
            tag == "Level" || tag == "ProjectInfo" || tag == "WallType" || tag == "FloorType" || tag == "Family" || tag == "WallFoundationType" || tag == "TextNoteType" || tag == "ViewFamilyType" || tag == "FilledRegionType" || tag == "DimensionType";

        private static void ReadOne(Document doc, XElement x)
        {
            Element e;
            switch (x.Name.LocalName)
            {
                case "ProjectInfo": e = new ProjectInfo(); break;
                case "Level": var lv = new Level(); lv.LoadElevation(Len(x, "elevation")); e = lv; break;
                case "Grid": var g = new Grid(Curve(x)); g.LoadExtents(Len(x, "bottom"), Len(x, "top")); e = g; break;
                case "WallType": var wt = new WallType(); wt.get_Parameter(BuiltInParameter.WALL_ATTR_WIDTH_PARAM).Load(Len(x, "width")); e = wt; break;
                case "FloorType":
                    var ft = new FloorType { IsFoundationSlab = (bool?)x.Attribute("foundation") ?? false };
                    ft.get_Parameter(BuiltInParameter.FLOOR_ATTR_DEFAULT_THICKNESS_PARAM).Load(Len(x, "thickness")); e = ft; break;
                case "WallFoundationType":
                    var wft = new WallFoundationType();
                    wft.get_Parameter(BuiltInParameter.WALL_ATTR_WIDTH_PARAM).Load(Len(x, "width"));
                    wft.get_Parameter(BuiltInParameter.STRUCTURAL_FOUNDATION_THICKNESS).Load(Len(x, "thickness")); e = wft; break;
                case "Family":
                    var fam = new Family((BuiltInCategory)Enum.Parse(typeof(BuiltInCategory), (string)x.Attribute("category")));
                    Common(doc, fam, x);
                    foreach (var sx in x.Elements("Symbol")) Common(doc, new FamilySymbol(fam), sx);
                    return;
                case "Wall":
                    var w = new Wall(Curve(x));
                    w.LoadTypeId(Id(x, "type"));
                    Load(w, BuiltInParameter.WALL_BASE_CONSTRAINT, Id(x, "baseLevel"));
                    Load(w, BuiltInParameter.WALL_BASE_OFFSET, Len(x, "baseOffset"));
                    Load(w, BuiltInParameter.WALL_HEIGHT_TYPE, Id(x, "topLevel"));
                    Load(w, BuiltInParameter.WALL_TOP_OFFSET, Len(x, "topOffset"));
                    Load(w, BuiltInParameter.WALL_USER_HEIGHT_PARAM, Len(x, "height"));
                    e = w; break;
                case "Floor":
                    var f = new Floor(Curves(x)); f.LoadTypeId(Id(x, "type"));
                    Load(f, BuiltInParameter.LEVEL_PARAM, Id(x, "level"));
                    Load(f, BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM, Len(x, "offset"));
                    e = f; break;
                case "Column":
                    var col = new FamilyInstance(Symbol(doc, x), StructuralType.Column);
                    col.Location = new LocationPoint(Point(x, "at"), Deg(x, "rotation")) { Owner = col };
                    Load(col, BuiltInParameter.FAMILY_BASE_LEVEL_PARAM, Id(x, "baseLevel"));
                    Load(col, BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM, Len(x, "baseOffset"));
                    Load(col, BuiltInParameter.FAMILY_TOP_LEVEL_PARAM, Id(x, "topLevel"));
                    Load(col, BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM, Len(x, "topOffset"));
                    e = col; break;
                case "Beam":
                    var beam = new FamilyInstance(Symbol(doc, x), StructuralType.Beam);
                    beam.Location = new LocationCurve(Curve(x)) { Owner = beam };
                    Load(beam, BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM, Id(x, "level"));
                    e = beam; break;
                case "FamilyInstance":
                    var fi = new FamilyInstance(Symbol(doc, x), StructuralType.NonStructural);
                    fi.Location = new LocationPoint(Point(x, "at"), Deg(x, "rotation")) { Owner = fi };
                    fi.LoadLevel(Id(x, "level")); fi.HostId = Id(x, "host"); fi.OwnerViewId = Id(x, "view");
                    e = fi; break;
                case "Room":
                    var room = new Room(Curves(x));
                    Load(room, BuiltInParameter.ROOM_LEVEL_ID, Id(x, "level"));
                    Load(room, BuiltInParameter.ROOM_NUMBER, (string)x.Attribute("number") ?? "");
                    e = room; break;
                case "WallFoundation": var wf = new WallFoundation { WallId = Id(x, "wall") }; wf.LoadTypeId(Id(x, "type")); e = wf; break;
                case "Pipe": case "Duct":
                    var line = (Line)Curve(x);
                    var run = x.Name == "Pipe" ? (MEPCurve)new Pipe(line)
                        : new Duct(line, x.Attribute("diameter") != null ? ConnectorProfileType.Round : ConnectorProfileType.Rectangular);
                    run.LoadSize(Len(x, "diameter"), Len(x, "width"), Len(x, "height"));
                    run.LoadLevel(Id(x, "level"));
                    e = run; break;
                case "TextNoteType": e = new TextNoteType(); break;
                case "FilledRegionType": e = new FilledRegionType(); break;
                case "DimensionType": e = new DimensionType { StyleFamily = (string)x.Attribute("family") ?? DimensionType.LinearFamily }; break;
                case "ViewPlan": var vp = new ViewPlan((Level)doc.GetElement(Id(x, "level"))); if (x.Attribute("type") != null) vp.LoadTypeId(Id(x, "type")); e = vp; break;
                case "ViewFamilyType": e = new ViewFamilyType((ViewFamily)Enum.Parse(typeof(ViewFamily), (string)x.Attribute("family"))); break;
                case "TextNote":
                    var tn = new TextNote { OwnerViewId = Id(x, "view") };
                    tn.Location = new LocationPoint(Point(x, "at"), Deg(x, "rotation")) { Owner = tn };
                    tn.LoadText((string)x.Attribute("text") ?? ""); tn.LoadTypeId(Id(x, "type"));
                    e = tn; break;
                case "DataStorage": e = new DataStorage(); break;
                default: e = ReadMepTypes(x) ?? ReadBars(doc, x) ?? ReadLinks(doc, x) ?? ReadRoofTypes(x) ?? ReadSlabEdges(x) ?? ReadSheets(doc, x) ?? throw new Exceptions.InvalidOperationException("Unknown model-file element: " + x.Name); break;
            }
            Common(doc, e, x);
        }

        private static void Common(Document doc, Element e, XElement x)
        {
            if (x.Attribute("uniqueId") != null) e.UniqueId = (string)x.Attribute("uniqueId");
            if (!(e is FamilyInstance)) e.LoadName((string)x.Attribute("name") ?? "");
            doc.Place(e, Int(x, "id"));
            foreach (var p in x.Elements("Param")) ReadParam(e, p);
            foreach (var en in x.Elements("Entity")) ReadEntity(e, en);
            if (e is FamilyInstance fi && fi.Symbol != null) fi.Symbol.LoadActive(true);
        }

        private static FamilySymbol Symbol(Document doc, XElement x) =>
            doc.GetElement(Id(x, "symbol")) as FamilySymbol ?? throw new Exceptions.InvalidOperationException("No symbol " + (string)x.Attribute("symbol"));

        private static void Load(Element e, BuiltInParameter bip, object value) => e.get_Parameter(bip).Load(value);

        private static void ReadParam(Element e, XElement p)
        {
            var typeName = (string)p.Attribute("type") ?? "Text";
            var type = typeName == "ElementId" ? ParameterType.Invalid : (ParameterType)Enum.Parse(typeof(ParameterType), typeName);
            var storage = StorageOf(type, typeName);
            var value = Value(storage, type, (string)p.Attribute("value"));
            if (p.Attribute("builtIn") != null)
            {
                var bip = (BuiltInParameter)Enum.Parse(typeof(BuiltInParameter), (string)p.Attribute("builtIn"));
                var existing = e.get_Parameter(bip);
                if (existing != null) existing.Load(Value(existing.StorageType, existing.Definition.ParameterType, (string)p.Attribute("value")));
                else e.AddBuiltIn(bip, storage, type, value);
            }
            else e.AddParameter((string)p.Attribute("name"), storage, type, value).IsShared = (bool?)p.Attribute("shared") ?? false;
        }

        private static StorageType StorageOf(ParameterType type, string name) =>
            name == "ElementId" ? StorageType.ElementId
            : type == ParameterType.Text ? StorageType.String
            : type == ParameterType.Integer || type == ParameterType.YesNo ? StorageType.Integer : StorageType.Double;

        private static object Value(StorageType storage, ParameterType type, string text)
        {
            switch (storage)
            {
                case StorageType.String: return text ?? "";
                case StorageType.Integer: return int.Parse(text ?? "0", Inv);
                case StorageType.ElementId: return new ElementId(int.Parse(text ?? "-1", Inv));
                default: return ToInternal(type, double.Parse(text ?? "0", Inv));
            }
        }

        private static double ToInternal(ParameterType type, double v) =>
            type == ParameterType.Length ? v / Mm : type == ParameterType.Area ? v / 0.09290304
            : type == ParameterType.Volume ? v / 0.028316846592 : type == ParameterType.Angle ? v * Math.PI / 180 : v;

        private static void ReadSchema(XElement x)
        {
            var b = new SchemaBuilder(new Guid((string)x.Attribute("guid")));
            b.SetSchemaName((string)x.Attribute("name"));
            foreach (var f in x.Elements("Field"))
            {
                var container = (ContainerType)Enum.Parse(typeof(ContainerType), (string)f.Attribute("container") ?? "Simple");
                var type = Type.GetType((string)f.Attribute("type"), true);
                var fb = container == ContainerType.Map ? b.AddMapField((string)f.Attribute("name"), Type.GetType((string)f.Attribute("key"), true), type)
                       : container == ContainerType.Array ? b.AddArrayField((string)f.Attribute("name"), type)
                       : b.AddSimpleField((string)f.Attribute("name"), type);
                fb.SetDocumentation((string)f.Attribute("doc") ?? "");
            }
            b.Finish();
        }

        private static void ReadEntity(Element e, XElement x)
        {
            var schema = Schema.Lookup(new Guid((string)x.Attribute("schema")))
                         ?? throw new Exceptions.InvalidOperationException("Unknown schema " + (string)x.Attribute("schema"));
            var entity = new Entity(schema);
            foreach (var f in schema.ListFields())
            {
                var mine = x.Elements().Where(v => (string)v.Attribute("field") == f.FieldName).ToList();
                if (f.ContainerType == ContainerType.Map)
                {
                    var map = new Dictionary<object, object>();
                    foreach (var v in mine) map[Scalar(f.KeyType, (string)v.Attribute("key"))] = Scalar(f.ValueType, v.Value);
                    entity.Values[f.FieldName] = map;
                }
                else if (f.ContainerType == ContainerType.Array) entity.Values[f.FieldName] = mine.Select(v => Scalar(f.ValueType, v.Value)).ToList();
                else if (mine.Count > 0) entity.Values[f.FieldName] = Scalar(f.ValueType, mine[0].Value);
            }
            e.Entities[schema.GUID] = entity;
        }

        private static object Scalar(Type t, string s) =>
            t == typeof(string) ? s : t == typeof(ElementId) ? new ElementId(int.Parse(s, Inv))
            : t == typeof(Guid) ? (object)new Guid(s) : Convert.ChangeType(s, t, Inv);

        private static int Int(XElement x, string name) => int.Parse((string)x.Attribute(name), Inv);
        private static ElementId Id(XElement x, string name) => x.Attribute(name) == null ? ElementId.InvalidElementId : new ElementId(Int(x, name));
        private static double Len(XElement x, string name) => x.Attribute(name) == null ? 0 : double.Parse((string)x.Attribute(name), Inv) / Mm;
        private static double Deg(XElement x, string name) => x.Attribute(name) == null ? 0 : double.Parse((string)x.Attribute(name), Inv) * Math.PI / 180;
        private static XYZ Point(XElement x, string name)
        {
            var v = ((string)x.Attribute(name) ?? "0,0,0").Split(',').Select(s => double.Parse(s, Inv) / Mm).ToArray();
            return new XYZ(v[0], v[1], v.Length > 2 ? v[2] : 0);
        }
        private static Curve CurveOf(XElement c) => c.Attribute("through") != null
            ? Arc.Create(Point(c, "from"), Point(c, "to"), Point(c, "through"))
            : (Curve)Line.CreateBound(Point(c, "from"), Point(c, "to"));
        /// <summary>A curve given on the element itself (from/to attributes) or as its one child.</summary>
        private static Curve Curve(XElement x) => x.Attribute("from") != null ? CurveOf(x) : CurveOf(x.Elements().First(c => c.Name == "Line" || c.Name == "Arc"));
        private static List<Curve> Curves(XElement x) => x.Elements().Where(c => c.Name == "Line" || c.Name == "Arc").Select(CurveOf).ToList();

        // ---------------------------------------------------------------- writing
        internal static void Write(Document doc, string path)
        {
            var root = new XElement("Model", new XAttribute("version", doc.Application.VersionNumber));
            var used = new HashSet<Guid>(doc.Elements.Values.SelectMany(e => e.Entities.Keys));
            foreach (var s in Schema.ListSchemas().Where(s => used.Contains(s.GUID)))
                root.Add(new XElement("Schema", new XAttribute("guid", s.GUID), new XAttribute("name", s.SchemaName),
                    s.ListFields().Select(f => new XElement("Field", new XAttribute("name", f.FieldName), new XAttribute("container", f.ContainerType),
                        new XAttribute("type", f.ValueType.FullName), f.KeyType == null ? null : new XAttribute("key", f.KeyType.FullName),
                        new XAttribute("doc", f.Documentation ?? "")))));
            foreach (var e in doc.Elements.Values)
            {
                if (e is FamilySymbol) continue; // inside their family
                var x = WriteOne(e);
                if (x == null) { root.Add(new XComment(" not kept in the model file: " + e.GetType().Name + " " + e.Id + " ")); continue; }
                if (e is Family fam)
                    foreach (var s in doc.Elements.Values.OfType<FamilySymbol>().Where(s => s.FamilyId == fam.Id))
                        x.Add(Common(new XElement("Symbol"), s));
                root.Add(x);
            }
            foreach (var k in doc.Joins) root.Add(new XElement("Join", new XAttribute("a", (int)(k >> 32)), new XAttribute("b", (int)(k & 0xFFFFFFFF))));
            new XDocument(new XDeclaration("1.0", "utf-8", null), root).Save(path);
        }

        private static XElement WriteOne(Element e)
        {
            switch (e)
            {
                case ProjectInfo _: return Common(new XElement("ProjectInfo"), e);
                case Level l: return Common(new XElement("Level", A("elevation", l.Elevation)), e);
                case Grid g: return Common(new XElement("Grid", CurveAttrs(g.Curve), A("bottom", g.Bottom), A("top", g.Top)), e);
                case WallType wt: return Common(new XElement("WallType", A("width", wt.Width)), e);
                case FloorType ft: return Common(new XElement("FloorType", A("thickness", ft.DoubleOf(BuiltInParameter.FLOOR_ATTR_DEFAULT_THICKNESS_PARAM)),
                                                              ft.IsFoundationSlab ? new XAttribute("foundation", true) : null), e);
                case ContFootingType wft: return Common(new XElement("WallFoundationType", A("width", wft.DoubleOf(BuiltInParameter.WALL_ATTR_WIDTH_PARAM)),
                                                                     A("thickness", wft.DoubleOf(BuiltInParameter.STRUCTURAL_FOUNDATION_THICKNESS))), e);
                case Family f: return Common(new XElement("Family", new XAttribute("category", f.FamilyCategory.BuiltIn)), e);
                case Wall w:
                    return Common(new XElement("Wall", I("type", w.GetTypeId()), I("baseLevel", w.IdOf(BuiltInParameter.WALL_BASE_CONSTRAINT)),
                        A("baseOffset", w.DoubleOf(BuiltInParameter.WALL_BASE_OFFSET)), I("topLevel", w.IdOf(BuiltInParameter.WALL_HEIGHT_TYPE)),
                        A("topOffset", w.DoubleOf(BuiltInParameter.WALL_TOP_OFFSET)), A("height", w.DoubleOf(BuiltInParameter.WALL_USER_HEIGHT_PARAM)),
                        CurveElement(((LocationCurve)w.Location).Curve)), e);
                case Floor f:
                    return Common(new XElement("Floor", I("type", f.GetTypeId()), I("level", f.LevelId),
                        A("offset", f.DoubleOf(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM)), f.Profile.Select(CurveElement)), e);
                case FamilyInstance fi when fi.Symbol == null: return null;
                case FamilyInstance fi when fi.IsColumn && fi.Location is LocationPoint lp:
                    return Common(new XElement("Column", I("symbol", fi.GetTypeId()), P("at", lp.Point), D("rotation", lp.Rotation),
                        I("baseLevel", fi.IdOf(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM)), A("baseOffset", fi.DoubleOf(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM)),
                        I("topLevel", fi.IdOf(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM)), A("topOffset", fi.DoubleOf(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM))), e);
                case FamilyInstance fi when fi.IsBeam && fi.Location is LocationCurve lc:
                    return Common(new XElement("Beam", I("symbol", fi.GetTypeId()), I("level", fi.IdOf(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM)),
                        CurveAttrs(lc.Curve)), e);
                case FamilyInstance fi when fi.Location is LocationPoint lp:
                    return Common(new XElement("FamilyInstance", I("symbol", fi.GetTypeId()), I("level", fi.LevelId), P("at", lp.Point),
                        D("rotation", lp.Rotation), I("host", fi.HostId), I("view", fi.OwnerViewId)), e);
                case Room r:
                    return Common(new XElement("Room", new XAttribute("number", r.Number), I("level", r.LevelId), r.Outline.Select(CurveElement)), e);
                case ContFooting wf: return Common(new XElement("WallFoundation", I("type", wf.GetTypeId()), I("wall", wf.WallId)), e);
                case MEPCurve m when m is Pipe || m is Duct:
                    return Common(new XElement(m is Pipe ? "Pipe" : "Duct", I("level", m.LevelId), CurveAttrs(((LocationCurve)m.Location).Curve),
                        m.Shape == ConnectorProfileType.Round ? A("diameter", m.Diameter) : null,
                        m.Shape != ConnectorProfileType.Round ? A("width", m.Width) : null, m.Shape != ConnectorProfileType.Round ? A("height", m.Height) : null), e);
                case TextNoteType _: return Common(new XElement("TextNoteType"), e);
                case ViewPlan v: return Common(new XElement("ViewPlan", I("level", v.GenLevel?.Id), I("type", v.GetTypeId())), e);
                case DimensionType dt: return Common(new XElement("DimensionType", new XAttribute("family", dt.FamilyName)), e);
                case ViewFamilyType vft: return Common(new XElement("ViewFamilyType", new XAttribute("family", vft.ViewFamily)), e);
                case TextNote t: return Common(new XElement("TextNote", I("type", t.GetTypeId()), I("view", t.OwnerViewId), P("at", t.Coord),
                    D("rotation", ((LocationPoint)t.Location).Rotation), new XAttribute("text", t.Text)), e);
                case DataStorage _: return Common(new XElement("DataStorage"), e);
                default: return WriteBars(e) ?? WriteSheets(e);
            }
        }

        private static XElement Common(XElement x, Element e)
        {
            var own = x.Attributes().ToList();
            x.ReplaceAttributes(new XAttribute("id", e.Id.IntegerValue), e is FamilyInstance ? null : new XAttribute("name", e.Name ?? ""),
                                new XAttribute("uniqueId", e.UniqueId), own);
            foreach (var p in e.Params.Items.Where(p => p.BuiltIn == BuiltInParameter.INVALID))
                x.Add(new XElement("Param", new XAttribute("name", p.Definition.Name),
                    new XAttribute("type", p.StorageType == StorageType.ElementId ? "ElementId" : p.Definition.ParameterType.ToString()),
                    new XAttribute("value", ParamText(p)), p.IsShared ? new XAttribute("shared", true) : null));
            foreach (var kv in e.Entities)
            {
                var ex = new XElement("Entity", new XAttribute("schema", kv.Key));
                foreach (var f in kv.Value.Schema.ListFields())
                {
                    if (!kv.Value.Values.TryGetValue(f.FieldName, out var v) || v == null) continue;
                    if (v is IDictionary<object, object> map)
                        foreach (var item in map) ex.Add(new XElement("Item", new XAttribute("field", f.FieldName), new XAttribute("key", Text(item.Key)), Text(item.Value)));
                    else if (v is List<object> list) foreach (var item in list) ex.Add(new XElement("Element", new XAttribute("field", f.FieldName), Text(item)));
                    else ex.Add(new XElement("Value", new XAttribute("field", f.FieldName), Text(v)));
                }
                x.Add(ex);
            }
            return x;
        }

        private static string ParamText(Parameter p)
        {
            switch (p.StorageType)
            {
                case StorageType.String: return p.AsString() ?? "";
                case StorageType.Integer: return p.AsInteger().ToString(Inv);
                case StorageType.ElementId: return p.AsElementId().IntegerValue.ToString(Inv);
                default:
                    var t = p.Definition.ParameterType; var v = p.AsDouble();
                    v = t == ParameterType.Length ? v * Mm : t == ParameterType.Area ? v * 0.09290304 : t == ParameterType.Volume ? v * 0.028316846592
                        : t == ParameterType.Angle ? v * 180 / Math.PI : v;
                    return Num(v);
            }
        }

        private static string Text(object v) => v is ElementId id ? id.IntegerValue.ToString(Inv) : Convert.ToString(v, Inv);
        private static string Num(double v) => Math.Round(v, 6).ToString("0.######", Inv);
        private static XAttribute A(string name, double feet) => new XAttribute(name, Num(feet * Mm));
        private static XAttribute D(string name, double radians) => new XAttribute(name, Num(radians * 180 / Math.PI));
        private static XAttribute I(string name, ElementId id) => id == null || id.IntegerValue == -1 ? null : new XAttribute(name, id.IntegerValue);
        private static XAttribute P(string name, XYZ p) => new XAttribute(name, Num(p.X * Mm) + "," + Num(p.Y * Mm) + "," + Num(p.Z * Mm));
        private static object[] CurveAttrs(Curve c) => c is Arc
            ? new object[] { P("from", c.GetEndPoint(0)), P("to", c.GetEndPoint(1)), P("through", c.Evaluate(0.5, true)) }
            : new object[] { P("from", c.GetEndPoint(0)), P("to", c.GetEndPoint(1)) };
        private static XElement CurveElement(Curve c) => new XElement(c is Arc ? "Arc" : "Line", CurveAttrs(c));
    }
}
