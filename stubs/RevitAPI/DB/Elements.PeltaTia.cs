// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 047 PeltaTia calls: family load options and loading a family file, sub-transactions, failure handling
// options and resolutions, the active view, bounding-box and multi-category filters, instance geometry, and the
// MEP types (connector iteration, MEP systems, fittings, run types).
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public enum FamilySource { Project = 0, Family = 1 }

    /// <summary>Asked when a family being loaded is already in the document.</summary>
    public partial interface IFamilyLoadOptions
    {
        bool OnFamilyFound(bool familyInUse, out bool overwriteParameterValues);
        bool OnSharedFamilyFound(Family sharedFamily, bool familyInUse, out FamilySource source, out bool overwriteParameterValues);
    }

    public partial class Document
    {
        /// <summary>Loads the family that a family file (a model file holding one Family with its Symbols) defines;
        /// the family takes the file's name. False, with <paramref name="family"/> null, when a family of that name
        /// is already in the document. Needs an open transaction.</summary>
        public bool LoadFamily(string filename, out Family family)
        {
            family = null;
            var name = Path.GetFileNameWithoutExtension(filename);
            if (Elements.Values.OfType<Family>().Any(f => f.Name == name)) return false;
            var source = new Document(Application, filename);
            ModelFile.Read(source, filename);
            var fam = source.Elements.Values.OfType<Family>().FirstOrDefault()
                      ?? throw new Exceptions.InvalidOperationException("The file defines no family: " + filename);
            var copy = (Family)fam.CloneShallow();
            copy.CopyStateFrom(fam);
            copy.LoadName(name);
            Add(copy);
            foreach (var sym in source.Elements.Values.OfType<FamilySymbol>().Where(s => s.FamilyId == fam.Id).ToList())
            {
                var s = (FamilySymbol)sym.CloneShallow();
                s.CopyStateFrom(sym);
                s.FamilyId = copy.Id;
                Add(s);
            }
            family = copy;
            return true;
        }

        internal View ActiveViewSet;

        /// <summary>The view the user works in: the one made active last, else the document's first view.</summary>
        public View ActiveView => ActiveViewSet != null && ActiveViewSet.Document == this ? ActiveViewSet : Elements.Values.OfType<View>().FirstOrDefault();
    }

    /// <summary>A part of an open transaction that can be undone on its own.</summary>
    public partial class SubTransaction : IDisposable
    {
        private readonly Document _doc;
        private Transaction _owner;
        private int _mark;
        private TransactionStatus _status = TransactionStatus.Uninitialized;
        public SubTransaction(Document document) { _doc = document ?? throw new Exceptions.ArgumentNullException(nameof(document)); }

        public TransactionStatus Start()
        {
            if (_doc.OpenTransaction == null) throw new Exceptions.InvalidOperationException("A sub-transaction needs an open transaction.");
            if (_status == TransactionStatus.Started) throw new Exceptions.InvalidOperationException("The sub-transaction has already been started.");
            _owner = _doc.OpenTransaction;
            _mark = _owner.Undo.Count;
            return _status = TransactionStatus.Started;
        }

        public TransactionStatus Commit()
        {
            if (_status != TransactionStatus.Started) throw new Exceptions.InvalidOperationException("The sub-transaction has not been started.");
            return _status = TransactionStatus.Committed;
        }

        public TransactionStatus RollBack()
        {
            if (_status != TransactionStatus.Started) throw new Exceptions.InvalidOperationException("The sub-transaction has not been started.");
            while (_owner.Undo.Count > _mark) _owner.Undo.Pop()();
            return _status = TransactionStatus.RolledBack;
        }

        public TransactionStatus GetStatus() => _status;
        public bool HasStarted() => _status != TransactionStatus.Uninitialized;
        public bool HasEnded() => _status == TransactionStatus.Committed || _status == TransactionStatus.RolledBack;
        public void Dispose() { if (_status == TransactionStatus.Started && _doc.OpenTransaction == _owner) RollBack(); }
    }

    // ---------------------------------------------------------------- failures
    public enum FailureResolutionType
    {
        Invalid = -1, Default = 0, MoveElements = 1, DeleteElements = 2, SkipElements = 3, UnlockConstraints = 4,
        DetachElements = 5, QuitEditMode = 6, UnlockSketch = 7, SetValue = 8, SaveDocument = 9, ShowElements = 10, Others = 11
    }

    /// <summary>How a transaction treats the failures it meets when it commits.</summary>
    public partial class FailureHandlingOptions
    {
        internal IFailuresPreprocessor Preprocessor;
        internal bool ClearAfterRollback;
        internal FailureHandlingOptions() { }
        public FailureHandlingOptions SetFailuresPreprocessor(IFailuresPreprocessor preprocessor) { Preprocessor = preprocessor; return this; }
        public FailureHandlingOptions SetClearAfterRollback(bool clearAfterRollback) { ClearAfterRollback = clearAfterRollback; return this; }
    }

    public partial class Transaction
    {
        private FailureHandlingOptions _failureOptions = new FailureHandlingOptions();
        /// <summary>A copy of the options; changed options count once they are set back.</summary>
        public FailureHandlingOptions GetFailureHandlingOptions() =>
            new FailureHandlingOptions { Preprocessor = _failureOptions.Preprocessor, ClearAfterRollback = _failureOptions.ClearAfterRollback };
        public void SetFailureHandlingOptions(FailureHandlingOptions options) =>
            _failureOptions = options ?? throw new Exceptions.ArgumentNullException(nameof(options));
    }

    public partial class FailureMessageAccessor
    {
        internal readonly List<FailureResolutionType> Resolutions = new List<FailureResolutionType>();
        private FailureResolutionType _current = FailureResolutionType.Default;
        internal bool Resolved;

        /// <summary>False once the failure has been resolved or deleted.</summary>
        public bool IsValidObject => !Resolved;
        public bool HasResolutionOfType(FailureResolutionType type) => Resolutions.Contains(type);
        public bool HasResolutions() => Resolutions.Count > 0;
        public FailureResolutionType GetCurrentResolutionType() => _current;
        public void SetCurrentResolutionType(FailureResolutionType type)
        {
            if (!HasResolutionOfType(type)) throw new Exceptions.ArgumentException("The failure has no resolution of type " + type + ".");
            _current = type;
        }
    }

    public partial class FailuresAccessor
    {
        /// <summary>Resolves the failure with its current resolution: it leaves the list of failures.</summary>
        public void ResolveFailure(FailureMessageAccessor failure)
        {
            if (!Messages.Remove(failure)) throw new Exceptions.ArgumentException("The failure is not one of this transaction's.");
            failure.Resolved = true;
        }
    }

    // ---------------------------------------------------------------- filters
    /// <summary>A box along the axes, given by its lowest and highest corner.</summary>
    public partial class Outline
    {
        public Outline(XYZ minimumPoint, XYZ maximumPoint) { MinimumPoint = minimumPoint; MaximumPoint = maximumPoint; }
        public XYZ MinimumPoint { get; set; }
        public XYZ MaximumPoint { get; set; }
    }

    public partial class FilteredElementCollector
    {
        /// <summary>Leaves the given elements out.</summary>
        public FilteredElementCollector Excluding(ICollection<ElementId> idsToExclude)
        {
            var ids = new HashSet<int>(idsToExclude.Select(i => i.IntegerValue));
            return Where(e => !ids.Contains(e.Id.IntegerValue));
        }
    }

    /// <summary>Elements whose bounding box meets the outline.</summary>
    public partial class BoundingBoxIntersectsFilter : ElementQuickFilter
    {
        private readonly Outline _outline;
        public BoundingBoxIntersectsFilter(Outline outline) { _outline = outline; }
        internal override bool Passes(Element e)
        {
            var b = e.get_BoundingBox(null);
            return (b != null && b.Min.X <= _outline.MaximumPoint.X && b.Max.X >= _outline.MinimumPoint.X &&
                   b.Min.Y <= _outline.MaximumPoint.Y && b.Max.Y >= _outline.MinimumPoint.Y &&
                   b.Min.Z <= _outline.MaximumPoint.Z && b.Max.Z >= _outline.MinimumPoint.Z)
                   != Inverted;   // the inverted filter (Openings.DorsaTo.cs) passes what the box misses
        }
    }

    /// <summary>Elements whose bounding box holds the point.</summary>
    public partial class BoundingBoxContainsPointFilter : ElementQuickFilter
    {
        private readonly XYZ _point;
        public BoundingBoxContainsPointFilter(XYZ point) { _point = point; }
        internal override bool Passes(Element e)
        {
            var b = e.get_BoundingBox(null);
            var t = _tolerance;
            return b != null && b.Min.X - t <= _point.X && _point.X <= b.Max.X + t && b.Min.Y - t <= _point.Y && _point.Y <= b.Max.Y + t &&
                   b.Min.Z - t <= _point.Z && _point.Z <= b.Max.Z + t;
        }
    }

    /// <summary>Elements of any of the categories.</summary>
    public partial class ElementMulticategoryFilter : ElementQuickFilter
    {
        private readonly HashSet<BuiltInCategory> _categories;
        public ElementMulticategoryFilter(ICollection<BuiltInCategory> categories) { _categories = new HashSet<BuiltInCategory>(categories); }
        internal override bool Passes(Element e) => e.Category != null && _categories.Contains(e.Category.BuiltIn);
    }

    // ---------------------------------------------------------------- geometry
    public enum ViewDetailLevel { Undefined = 0, Coarse = 1, Medium = 2, Fine = 3 }

    public partial class Options
    {
        public ViewDetailLevel DetailLevel { get; set; } = ViewDetailLevel.Undefined;
    }

    /// <summary>A placed copy of a type's geometry. The stand-in gives instances their bodies in model coordinates,
    /// so it makes none of these itself.</summary>
    public partial class GeometryInstance : GeometryObject
    {
        internal GeometryInstance(Element symbol, Transform transform) { Symbol = symbol; Transform = transform; }
        public Element Symbol { get; }
        public Transform Transform { get; }
        /// <summary>The type's geometry in its own coordinates.</summary>
        public GeometryElement SymbolGeometry => Symbol?.get_Geometry(new Options()) ?? new GeometryElement(Enumerable.Empty<GeometryObject>());
        /// <summary>The type's geometry placed by the instance's transform.</summary>
        public GeometryElement GetInstanceGeometry() => SymbolGeometry.GetTransformed(Transform);
    }

    public partial class GeometryElement
    {
        /// <summary>A copy moved by the transform.</summary>
        public GeometryElement GetTransformed(Transform transform) =>
            new GeometryElement(Items.Select(g => g is Solid s ? s.Transformed(transform) : g is Curve c ? c.CreateTransformed(transform)
                : g is GeometryInstance gi ? new GeometryInstance(gi.Symbol, Compose(transform, gi.Transform)) : g));

        private static Transform Compose(Transform outer, Transform inner)
        {
            var t = Transform.Identity;
            t.BasisX = outer.OfVector(inner.BasisX); t.BasisY = outer.OfVector(inner.BasisY); t.BasisZ = outer.OfVector(inner.BasisZ);
            t.Origin = outer.OfPoint(inner.Origin);
            return t;
        }
    }

    // ---------------------------------------------------------------- parameters
    public partial class Parameter
    {
        /// <summary>The value as the user interface shows it: lengths in millimetres ("300 mm"), areas in square
        /// metres, volumes in cubic metres, angles in degrees; texts and numbers as they are; ids as numbers.</summary>
        public string AsValueString()
        {
            var inv = System.Globalization.CultureInfo.InvariantCulture;
            switch (StorageType)
            {
                case StorageType.String: return AsString();
                case StorageType.Integer: return ValueText?.Invoke() ?? AsInteger().ToString(inv);
                case StorageType.ElementId: return ValueText?.Invoke() ?? AsElementId().IntegerValue.ToString(inv);
                case StorageType.Double:
                    var v = AsDouble();
                    switch (Definition.ParameterType)
                    {
                        case ParameterType.Length: return Math.Round(v * 304.8, 3).ToString("0.###", inv) + " mm";
                        case ParameterType.Area: return Math.Round(v * 0.09290304, 3).ToString("0.###", inv) + " m²";
                        case ParameterType.Volume: return Math.Round(v * 0.028316846592, 3).ToString("0.###", inv) + " m³";
                        case ParameterType.Angle: return Math.Round(v * 180 / Math.PI, 2).ToString("0.##", inv) + "°";
                        default: return v.ToString(inv);
                    }
                default: return null;
            }
        }
    }

    // ---------------------------------------------------------------- MEP
    /// <summary>What a connector is; 32 (the kind the program skips as no end point) is a logical connector.</summary>
    public enum ConnectorType { Invalid = 0, End = 1, Curve = 2, Physical = 19, Logical = 32 }

    public partial class Connector
    {
        /// <summary>The stand-in's connectors are the ends of runs and the ports of fittings.</summary>
        public ConnectorType ConnectorType => ConnectorType.End;
        /// <summary>Whether the connector moves when what it is joined to moves: the ends of runs and the ports of
        /// fittings do.</summary>
        public bool IsMovable => Owner is MEPCurve || Owner is FamilyInstance;
    }

    public partial class ConnectorSet
    {
        public ConnectorSetIterator ForwardIterator() => new ConnectorSetIterator(Items.ToList());
    }

    public partial class ConnectorSetIterator : IEnumerator
    {
        private readonly List<Connector> _items;
        private int _at = -1;
        internal ConnectorSetIterator(List<Connector> items) { _items = items; }
        public object Current => _items[_at];
        public bool MoveNext() => ++_at < _items.Count;
        public void Reset() => _at = -1;
    }

    /// <summary>A piping or duct system; its connectors are the open ends it serves.</summary>
    public partial class MEPSystem : Element
    {
        internal MEPSystem() : base(BuiltInCategory.INVALID) { }
    }
}

namespace Autodesk.Revit.DB.Mechanical
{
    /// <summary>The MEP model of a fitting family instance.</summary>
    public partial class MechanicalFitting : MEPModel
    {
        internal MechanicalFitting(ConnectorManager manager, PartType partType) : base(manager) { PartType = partType; }
        public PartType PartType { get; }
    }

    public partial class DuctType : MEPCurveType
    {
        internal DuctType() : base(BuiltInCategory.OST_DuctCurves) { }
    }
}

namespace Autodesk.Revit.DB.Plumbing
{
    public partial class PipeType : MEPCurveType
    {
        internal PipeType() : base(BuiltInCategory.OST_PipeCurves) { }
    }
}

namespace Autodesk.Revit.DB.Electrical
{
    public partial class ConduitType : ElementType
    {
        internal ConduitType() : base(BuiltInCategory.OST_Conduit) { }
        /// <summary>Whether runs of this type are joined by fittings (rather than without them).</summary>
        public bool IsWithFitting { get; internal set; } = true;
    }
}

namespace Autodesk.Revit.DB
{
    /// <summary>What kind of fitting a family makes.</summary>
    public enum PartType
    {
        Undefined = 0, Normal = 1, DuctMounted = 2, JunctionBox = 3, AttachesTo = 4, BreaksInto = 5, Elbow = 6, Tee = 7,
        Transition = 8, Cross = 9, Cap = 10, TapPerpendicular = 11, TapAdjustable = 12, Offset = 13, Union = 14
    }
}

namespace Autodesk.Revit.Creation
{
    public partial class Application
    {
        public DB.Options NewGeometryOptions() => new DB.Options();
    }
}
