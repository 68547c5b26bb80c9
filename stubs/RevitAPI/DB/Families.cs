// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Families, their types (symbols) and placed instances. An instance's body comes from its type's length parameters
// "b" and "h" (the section, as the program's structural families name them): a column is the b x h section from
// its base level (+ offset) to its top level (+ offset); a beam is the b x h section hanging under its location
// line; any other instance is a b x h x "H" box on its point. A type without these sizes gives no body. An instance of
// a family loaded from a family document also holds what that document draws (Elements.BridgeModelChange.cs).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB.Structure;

namespace Autodesk.Revit.DB
{
    public partial class Family : Element
    {
        internal Family(BuiltInCategory category) : base(BuiltInCategory.INVALID) { FamilyCategory = Category.Of(category); }
        public Category FamilyCategory { get; }
        public ISet<ElementId> GetFamilySymbolIds() =>
            new HashSet<ElementId>(Document.Elements.Values.OfType<FamilySymbol>().Where(s => s.FamilyId == Id).Select(s => s.Id));
        /// <summary>The form of releases before 2015.</summary>
        public FamilySymbolSet Symbols
        {
            get
            {
                var set = new FamilySymbolSet();
                set.Items.AddRange(Document.Elements.Values.OfType<FamilySymbol>().Where(s => s.FamilyId == Id));
                return set;
            }
        }
    }

    public partial class FamilySymbolSet : IEnumerable
    {
        internal readonly List<FamilySymbol> Items = new List<FamilySymbol>();
        public int Size => Items.Count;
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    public partial class FamilySymbol : ElementType
    {
        private bool _active;
        internal FamilySymbol(Family family) : base(family == null ? BuiltInCategory.INVALID : family.FamilyCategory.BuiltIn) { FamilyId = family?.Id ?? ElementId.InvalidElementId; }
        internal ElementId FamilyId;
        public Family Family => Document?.GetElement(FamilyId) as Family;
        public bool IsActive => _active;
        public void Activate() { if (_active) return; Document.Journal(() => _active = false); _active = true; }
        internal void LoadActive(bool active) => _active = active;
        internal override bool DependsOn(ElementId id) => base.DependsOn(id) || FamilyId == id;
        internal double Size(string name) => LookupParameter(name)?.AsDouble() ?? 0;
    }

    public partial class Instance : Element
    {
        internal Instance(BuiltInCategory category) : base(category) { }
    }

    public partial class FamilyInstance : Instance
    {
        private ElementId _levelId = ElementId.InvalidElementId;
        /// <summary>A fitting placed by the host between runs: no type of its own.</summary>
        internal FamilyInstance(BuiltInCategory category) : base(category) { StructuralType = StructuralType.NonStructural; }
        public MEPModel MEPModel { get; internal set; }
        /// <summary>An instance is named after its type.</summary>
        public override string Name { get => Symbol?.Name ?? ""; set => throw new Exceptions.InvalidOperationException("An instance takes its type's name."); }
        internal FamilyInstance(FamilySymbol symbol, StructuralType structuralType)
            : base(symbol.Category?.BuiltIn ?? BuiltInCategory.INVALID)
        {
            LoadTypeId(symbol.Id);
            StructuralType = structuralType;
            BindParameters();
        }

        public StructuralType StructuralType { get; }
        public FamilySymbol Symbol { get => Document?.GetElement(GetTypeId()) as FamilySymbol; set => ChangeTypeId(value.Id); }
        public Element Host => Document?.GetElement(HostId);
        internal ElementId HostId = ElementId.InvalidElementId;
        internal bool[] JoinAllowedAtEnd = { true, true };
        internal override void CopyStateFrom(Element source)
        {
            base.CopyStateFrom(source);
            JoinAllowedAtEnd = (bool[])JoinAllowedAtEnd.Clone();
            MEPModel = null;
        }

        internal bool IsColumn => StructuralType == StructuralType.Column ||
            Category?.BuiltIn == BuiltInCategory.OST_StructuralColumns || Category?.BuiltIn == BuiltInCategory.OST_Columns;
        internal bool IsBeam => StructuralType == StructuralType.Beam || StructuralType == StructuralType.Brace;

        /// <summary>A column's level is its base level; a beam's is its reference level.</summary>
        public override ElementId LevelId => IsColumn ? IdOf(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM) : IsBeam ? IdOf(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM) : _levelId;
        internal void LoadLevel(ElementId id) => _levelId = id;

        internal override void BindParameters()
        {
            BindOpeningParameters(); if (IsColumn)
            {
                AddBuiltIn(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM, StorageType.ElementId, ParameterType.Invalid, ElementId.InvalidElementId);
                AddBuiltIn(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM, StorageType.ElementId, ParameterType.Invalid, ElementId.InvalidElementId);
                AddBuiltIn(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM, StorageType.Double, ParameterType.Length, 0.0);
                AddBuiltIn(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM, StorageType.Double, ParameterType.Length, 0.0);
                // the schedule's base and top offsets of a column are these two offsets under other names
                AddBuiltIn(BuiltInParameter.SCHEDULE_BASE_LEVEL_OFFSET_PARAM, StorageType.Double, ParameterType.Length, 0.0, false,
                    () => DoubleOf(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM), v => Params.Find(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM).Set(Convert.ToDouble(v)));
                AddBuiltIn(BuiltInParameter.SCHEDULE_TOP_LEVEL_OFFSET_PARAM, StorageType.Double, ParameterType.Length, 0.0, false,
                    () => DoubleOf(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM), v => Params.Find(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM).Set(Convert.ToDouble(v)));
            }
            else if (IsBeam)
                { AddBuiltIn(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM, StorageType.ElementId, ParameterType.Invalid, ElementId.InvalidElementId); BindJustificationParameters(); BindBeamOffsetParameters(); BindBeamElevationParameters(); }
        }

        private double LevelZ(BuiltInParameter bip) => (Document?.GetElement(IdOf(bip)) as Level)?.Elevation ?? 0;

        internal override IEnumerable<GeometryObject> BuildGeometry()
        {
            foreach (var g in DefinitionInstance()) yield return g;   // a family with a definition (Elements.BridgeModelChange.cs)
            foreach (var g in OpeningBody()) yield return g;   // a door or window in a wall (Openings.GarsaFenLintels.cs)
            var sym = Symbol;
            if (sym == null) yield break;
            double b = sym.Size("b"), h = sym.Size("h");
            if (b <= 0 || h <= 0) yield break;
            if (IsBeam && Location is LocationCurve lc && lc.Curve is Line line)
            {
                // the section hangs under the line: b across, h down
                var side = XYZ.BasisZ.CrossProduct(line.Direction).Normalize() * (b / 2);
                var a = line.GetEndPoint(0);
                var section = new List<XYZ> { a - side, a + side, a + side - XYZ.BasisZ * h, a - side - XYZ.BasisZ * h };
                yield return Solid.Extrude(section, line.GetEndPoint(1) - a);
                yield break;
            }
            if (!(Location is LocationPoint lp)) yield break;
            double z0, height;
            if (IsColumn)
            {
                z0 = LevelZ(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM) + DoubleOf(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM);
                height = LevelZ(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM) + DoubleOf(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM) - z0;
            }
            else { z0 = lp.Point.Z; height = sym.Size("H"); }
            if (height <= 0) yield break;
            var turn = Transform.CreateRotationAtPoint(XYZ.BasisZ, lp.Rotation, new XYZ(lp.Point.X, lp.Point.Y, z0));
            var c = new XYZ(lp.Point.X, lp.Point.Y, z0);
            var box = new List<XYZ> { c + new XYZ(-b / 2, -h / 2, 0), c + new XYZ(b / 2, -h / 2, 0), c + new XYZ(b / 2, h / 2, 0), c + new XYZ(-b / 2, h / 2, 0) }
                .Select(turn.OfPoint).ToList();
            yield return Solid.Extrude(box, new XYZ(0, 0, height));
        }

        internal override bool DependsOn(ElementId id) => base.DependsOn(id) || HostId == id || (IsBeam && IdOf(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM) == id) ||
            (IsColumn && IdOf(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM) == id);
    }
}

namespace Autodesk.Revit.DB.Structure
{
    public enum StructuralType { NonStructural = 0, Beam = 1, Brace = 2, Column = 3, Footing = 4, UnknownFraming = 5 }
}
