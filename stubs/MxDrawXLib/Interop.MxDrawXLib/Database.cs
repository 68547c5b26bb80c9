// Stand-in for the MxDraw CAD control's COM interop assembly (Interop.MxDrawXLib): the drawing database — objects
// with ids and handles, the layer table, the block table with model space and the blocks, and their iterators.
// Written from the callers in 055 and 065. A database is saved and read as ASCII DXF (DxfFile.cs): SaveAs writes DXF
// whatever the file is called, and ReadDwgFile reads a DXF file; a binary DWG file can't be read here (it is
// reported as not read).
using System;
using System.Collections.Generic;

namespace MxDrawXLib
{
    /// <summary>Anything the database holds: it has an id (0 until it is added to a database) and a handle.</summary>
    public partial class MxDrawMcDbObject
    {
        private static readonly Dictionary<long, WeakReference> registry = new Dictionary<long, WeakReference>();
        private static long lastId = 0x1F0;

        internal MxDrawDatabase Db;
        internal long Id;
        internal bool Erased;

        public long ObjectID { get { return Id; } }

        public string handle { get { return Id == 0 ? "" : Id.ToString("X"); } }

        /// <summary>The stand-in keeps no open/close states: every object may be written.</summary>
        public void AssertWriteEnabled() { }

        /// <summary>A named property; Nothing where the object has no such property.</summary>
        public virtual MxDrawResbuf GetProp(string name) { return null; }

        public virtual void Erase() { Erased = true; }

        internal void Register(MxDrawDatabase db)
        {
            Db = db;
            lock (registry)
            {
                if (Id == 0) Id = ++lastId;
                registry[Id] = new WeakReference(this);
            }
        }

        /// <summary>The live object with that id, in whichever database holds it.</summary>
        internal static MxDrawMcDbObject Find(long id)
        {
            lock (registry)
            {
                WeakReference w;
                var o = registry.TryGetValue(id, out w) ? w.Target as MxDrawMcDbObject : null;
                return o == null || o.Erased ? null : o;
            }
        }
    }

    /// <summary>A drawing: layers, blocks, model space and text styles.</summary>
    public partial class MxDrawDatabase
    {
        internal readonly MxDrawLayerTable Layers;
        internal readonly MxDrawBlockTable Blocks;
        internal readonly MxDrawBlockTableRecord ModelSpace;
        internal readonly Dictionary<string, string[]> TextStyles = new Dictionary<string, string[]>(StringComparer.OrdinalIgnoreCase);

        public MxDrawDatabase()
        {
            Layers = new MxDrawLayerTable(this);
            Blocks = new MxDrawBlockTable(this);
            Layers.Add("0");
            ModelSpace = Blocks.Add("*Model_Space");
        }

        public MxDrawBlockTableRecord CurrentSpace { get { return ModelSpace; } }

        public MxDrawLayerTable GetLayerTable() { return Layers; }

        public MxDrawBlockTable GetBlockTable() { return Blocks; }

        public MxDrawMcDbObject ObjectIdToObject(long id)
        {
            var o = MxDrawMcDbObject.Find(id);
            return o != null && o.Db == this ? o : null;
        }

        public MxDrawMcDbObject HandleToObject(string handle)
        {
            long id;
            return long.TryParse(handle, System.Globalization.NumberStyles.HexNumber, null, out id) ? ObjectIdToObject(id) : null;
        }

        /// <summary>Writes the drawing as ASCII DXF (the version number is not used). False when it can't be written.</summary>
        public bool SaveAs(string fileName, int version)
        {
            try { DxfFile.Write(this, fileName); return true; }
            catch (System.IO.IOException) { return false; }
            catch (UnauthorizedAccessException) { return false; }
        }

        /// <summary>Replaces the drawing by the one in the file (ASCII DXF). False when the file can't be read.</summary>
        public bool ReadDwgFile(string fileName, string password)
        {
            Clear();
            return DxfFile.Read(this, fileName);
        }

        internal void Clear()
        {
            foreach (var rec in Blocks.Records) foreach (var e in rec.Entities) e.Erased = true;
            foreach (var l in Layers.Records) l.Erased = true;
            Blocks.Records.RemoveAll(r => r != ModelSpace);
            ModelSpace.Entities.Clear();
            Layers.Records.Clear();
            Layers.Add("0");
            TextStyles.Clear();
        }

        internal static MxDrawMcDbObject FindObject(long id) { return MxDrawMcDbObject.Find(id); }
    }

    /// <summary>A layer: its name and colour.</summary>
    public partial class MxDrawLayerTableRecord : MxDrawMcDbObject
    {
        private MxDrawMcCmColor color = new MxDrawMcCmColorClass { Index = 7 };

        public string Name { get; set; }

        public MxDrawMcCmColor Color
        {
            get { return color.Copy(); }
            set { color = value.Copy(); }
        }

        internal bool LayerOff, IsLocked;

        /// <summary>The stand-in keeps no extension dictionaries.</summary>
        public bool HasExtensionDictionary { get { return false; } }
    }

    public partial class MxDrawLayerTable : MxDrawMcDbObject
    {
        internal readonly List<MxDrawLayerTableRecord> Records = new List<MxDrawLayerTableRecord>();

        internal MxDrawLayerTable(MxDrawDatabase db) { Db = db; }

        public bool Has(string name) { return Find(name) != null; }

        /// <summary>The layer of that name, added if there is none.</summary>
        public MxDrawLayerTableRecord Add(string name)
        {
            var rec = Find(name);
            if (rec != null) return rec;
            rec = new MxDrawLayerTableRecord { Name = name };
            rec.Register(Db);
            Records.Add(rec);
            return rec;
        }

        public MxDrawLayerTableRecord GetAt(string name, bool openErased)
        {
            foreach (var r in Records)
                if (string.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase) && (openErased || !r.Erased)) return r;
            return null;
        }

        public MxDrawLayerTableIterator NewIterator() { return new MxDrawLayerTableIterator(Records); }

        internal MxDrawLayerTableRecord Find(string name) { return GetAt(name, false); }
    }

    public partial class MxDrawBlockTable : MxDrawMcDbObject
    {
        internal readonly List<MxDrawBlockTableRecord> Records = new List<MxDrawBlockTableRecord>();

        internal MxDrawBlockTable(MxDrawDatabase db) { Db = db; }

        public MxDrawBlockTableIterator NewIterator() { return new MxDrawBlockTableIterator(Records); }

        internal MxDrawBlockTableRecord Find(string name)
        {
            foreach (var r in Records)
                if (!r.Erased && string.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase)) return r;
            return null;
        }

        internal MxDrawBlockTableRecord Add(string name)
        {
            var rec = Find(name);
            if (rec != null) return rec;
            rec = new MxDrawBlockTableRecord { Name = name };
            rec.Register(Db);
            Records.Add(rec);
            return rec;
        }

        /// <summary>A new block of a name not yet taken, made of copies of the entities.</summary>
        internal MxDrawBlockTableRecord AddAnonymous(string prefix)
        {
            int n = 0;
            while (Find(prefix + n) != null) n++;
            return Add(prefix + n);
        }
    }

    /// <summary>A block: model space or a block definition, with the entities it holds.</summary>
    public partial class MxDrawBlockTableRecord : MxDrawMcDbObject
    {
        internal readonly List<MxDrawEntity> Entities = new List<MxDrawEntity>();
        internal MxDrawPoint Base = MxDrawPoint.Of(0, 0);

        internal string Name;

        public MxDrawBlockTableRecordIterator NewIterator() { return new MxDrawBlockTableRecordIterator(Entities); }

        public MxDrawLine AddLine(double x1, double y1, double x2, double y2)
        {
            return Append(new MxDrawLine { Start = MxDrawPoint.Of(x1, y1), End = MxDrawPoint.Of(x2, y2) });
        }

        public MxDrawCircle AddCircle(double cx, double cy, double radius)
        {
            return Append(new MxDrawCircle { C = MxDrawPoint.Of(cx, cy), Radius = radius });
        }

        /// <summary>An arc counter-clockwise from the start angle to the end angle (radians).</summary>
        public MxDrawArc AddArc(double cx, double cy, double radius, double startAngle, double endAngle)
        {
            return Append(new MxDrawArc { C = MxDrawPoint.Of(cx, cy), Radius = radius, StartAngle = startAngle, EndAngle = endAngle });
        }

        /// <summary>An ellipse from its centre, the end of its major axis (relative to the centre) and the minor/major ratio.</summary>
        public MxDrawEllipse AddEllipse(double cx, double cy, double majorAxisX, double majorAxisY, double radiusRatio)
        {
            return Append(new MxDrawEllipse { C = MxDrawPoint.Of(cx, cy), Major = MxDrawPoint.Of(majorAxisX, majorAxisY), RadiusRatio = radiusRatio });
        }

        /// <summary>An open polyline through the points, of constant width.</summary>
        public MxDrawPolyline AddPolyline2(MxDrawPoints points, double width)
        {
            var pl = new MxDrawPolyline();
            foreach (var p in points.List) pl.AddVertexAt(p, 0, width, width);
            return Append(pl);
        }

        /// <summary>"AddCustomEntity,&lt;guid&gt;" adds a custom entity of that type; the result holds its id.</summary>
        public override MxDrawResbuf GetProp(string name)
        {
            const string add = "AddCustomEntity,";
            if (name != null && name.StartsWith(add, StringComparison.Ordinal))
            {
                var ent = Append(new MxDrawCustomEntity { TypeGuid = name.Substring(add.Length) });
                var res = new MxDrawResbufClass();
                res.AddObject(ent);
                return res;
            }
            return base.GetProp(name);
        }

        /// <summary>Adds the entity (not yet in a database) to this block, on the layer it names (made if missing).</summary>
        internal T Append<T>(T ent) where T : MxDrawEntity
        {
            if (Db != null) Db.Layers.Add(ent.layer);
            ent.Owner = this;
            ent.Erased = false;
            ent.Register(Db);
            if (!Entities.Contains(ent)) Entities.Add(ent);
            return ent;
        }
    }

    /// <summary>
    /// Walks the entities a block holds when the iterator is made or started (those added meanwhile are not
    /// visited); erased ones are passed over. A new iterator stands on the first entity.
    /// </summary>
    public partial class MxDrawBlockTableRecordIterator
    {
        private readonly List<MxDrawEntity> source;
        private List<MxDrawEntity> list;
        private int pos;

        internal MxDrawBlockTableRecordIterator(List<MxDrawEntity> source) { this.source = source; Start(true, true); }

        public void Start(bool atBeginning, bool skipDeleted) { list = new List<MxDrawEntity>(source); pos = 0; Skip(); }
        public bool Done() { return pos >= list.Count; }
        public void Step(bool forward, bool skipDeleted) { pos++; Skip(); }
        public MxDrawEntity GetEntity() { return Done() ? null : list[pos]; }

        private void Skip() { while (pos < list.Count && list[pos].Erased) pos++; }
    }

    public partial class MxDrawLayerTableIterator
    {
        private readonly List<MxDrawLayerTableRecord> list;
        private int pos;

        internal MxDrawLayerTableIterator(List<MxDrawLayerTableRecord> list) { this.list = list; Skip(); }

        public void Start(bool atBeginning, bool skipDeleted) { pos = 0; Skip(); }
        public bool Done() { return pos >= list.Count; }
        public void Step(bool forward, bool skipDeleted) { pos++; Skip(); }
        public MxDrawLayerTableRecord GetRecord() { return Done() ? null : list[pos]; }

        private void Skip() { while (pos < list.Count && list[pos].Erased) pos++; }
    }

    public partial class MxDrawBlockTableIterator
    {
        private readonly List<MxDrawBlockTableRecord> list;
        private int pos;

        internal MxDrawBlockTableIterator(List<MxDrawBlockTableRecord> list) { this.list = list; Skip(); }

        public void Start(bool atBeginning, bool skipDeleted) { pos = 0; Skip(); }
        public bool Done() { return pos >= list.Count; }
        public void Step(bool forward, bool skipDeleted) { pos++; Skip(); }
        public MxDrawBlockTableRecord GetRecord() { return Done() ? null : list[pos]; }

        private void Skip() { while (pos < list.Count && list[pos].Erased) pos++; }
    }
}
