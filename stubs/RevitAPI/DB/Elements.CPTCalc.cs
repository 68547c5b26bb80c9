// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 058 CPTCalc calls beyond the other files. Plain in-memory
// behaviour, written from the callers.
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    /// <summary>An ordered array of elements (the beams met at a beam's ends, the boards crossed ...):
    /// Append adds at the end, Size counts, Item reads by index.</summary>
    public class ElementArray : IEnumerable
    {
        readonly List<Element> items = new List<Element>();
        public ElementArray() { }
        public void Append(Element element) => items.Add(element);
        public int Size => items.Count;
        public bool IsEmpty => items.Count == 0;
        [System.Runtime.CompilerServices.IndexerName("Item")]
        public Element this[int index] { get => items[index]; set => items[index] = value; }
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }

    /// <summary>A solid holds nothing outside managed memory here, so disposing it frees nothing.</summary>
    public partial class Solid : System.IDisposable
    {
        public void Dispose() { }
    }

    public static partial class BooleanOperationsUtils
    {
        /// <summary>The part of <paramref name="solid"/> on the side of <paramref name="plane"/> that its normal points to,
        /// closed by the cut: each face is clipped to that side, and the cut's edges, chained into loops, close it.
        /// A solid wholly on the other side gives an empty solid.</summary>
        public static Solid CutWithHalfSpace(Solid solid, Plane plane)
        {
            if (solid == null) throw new Exceptions.ArgumentNullException(nameof(solid));
            if (plane == null) throw new Exceptions.ArgumentNullException(nameof(plane));
            const double eps = 1e-9;
            var n = plane.Normal; var o = plane.Origin;
            double Dist(XYZ p) => (p - o).DotProduct(n);
            // the same point for an edge whichever face clips it
            XYZ Cut(XYZ a, XYZ b)
            {
                if (string.CompareOrdinal(Key(a), Key(b)) > 0) { var t = a; a = b; b = t; }
                double da = Dist(a), db = Dist(b);
                return a + (b - a) * (da / (da - db));
            }
            var faces = new List<IList<XYZ>>();
            var capSegments = new List<(XYZ from, XYZ to)>();
            foreach (var f in solid.FaceList)
            {
                var v = f.Vertices;
                var kept = new List<XYZ>();
                XYZ exit = null, firstEntry = null;
                for (int i = 0; i < v.Count; i++)
                {
                    XYZ a = v[i], b = v[(i + 1) % v.Count];
                    bool ina = Dist(a) >= -eps, inb = Dist(b) >= -eps;
                    if (ina) Add(kept, a);
                    if (ina && !inb) { var p = Cut(a, b); Add(kept, p); exit = p; }
                    else if (!ina && inb)
                    {
                        var p = Cut(a, b); Add(kept, p);
                        if (exit != null) { capSegments.Add((p, exit)); exit = null; }
                        else firstEntry = p;
                    }
                }
                // a face that begins outside: its first entry closes the last exit
                if (exit != null && firstEntry != null) capSegments.Add((firstEntry, exit));
                if (kept.Count > 1 && kept[0].IsAlmostEqualTo(kept[kept.Count - 1], eps)) kept.RemoveAt(kept.Count - 1);
                if (kept.Count >= 3) faces.Add(kept);
            }
            // the cut's edges run opposite to the faces' own edges along it: chain them into the closing faces
            var next = new Dictionary<string, XYZ>();
            foreach (var s in capSegments)
                if (!s.from.IsAlmostEqualTo(s.to, eps)) next[Key(s.from)] = s.to;
            while (next.Count > 0)
            {
                var startKey = next.Keys.First();
                var loop = new List<XYZ>();
                var key = startKey;
                while (next.TryGetValue(key, out var to))
                {
                    next.Remove(key);
                    loop.Add(to);
                    key = Key(to);
                    if (key == startKey) break;
                }
                if (loop.Count >= 3) faces.Add(loop);
            }
            return new Solid(faces);
        }

        private static void Add(List<XYZ> pts, XYZ p)
        {
            if (pts.Count == 0 || !pts[pts.Count - 1].IsAlmostEqualTo(p, 1e-9)) pts.Add(p);
        }

        private static string Key(XYZ p) => $"{System.Math.Round(p.X, 6)},{System.Math.Round(p.Y, 6)},{System.Math.Round(p.Z, 6)}";
    }

    public partial class FamilyInstance
    {
        /// <summary>Whether the instance was placed mirrored; the host here makes no mirrored copies.</summary>
        public bool Mirrored { get; internal set; }

        /// <summary>A column whose location is a line that is not vertical.</summary>
        public bool IsSlantedColumn =>
            IsColumn && Location is LocationCurve lc && lc.Curve != null &&
            !(lc.Curve.GetEndPoint(1) - lc.Curve.GetEndPoint(0)).Normalize().CrossProduct(XYZ.BasisZ).IsZeroLength();
    }

    /// <summary>What a wall type builds: the walls here are all basic (layered) walls.</summary>
    public enum WallKind { Unknown = -1, Basic = 0, Curtain = 1, Stacked = 2 }

    public partial class WallType
    {
        public WallKind Kind => WallKind.Basic;
    }

    /// <summary>The grid of a curtain wall and the cells between its lines.</summary>
    public partial class CurtainGrid
    {
        internal readonly List<CurtainCell> Cells = new List<CurtainCell>();
        internal CurtainGrid() { }
        public ICollection<CurtainCell> GetCurtainCells() => new List<CurtainCell>(Cells);
    }

    public partial class CurtainCell
    {
        internal CurtainCell() { }
        public CurveArrArray CurveLoops { get; internal set; } = new CurveArrArray();
    }

    public partial class Wall
    {
        /// <summary>The curtain grid of a curtain wall; basic walls (all the walls here) have none.</summary>
        public CurtainGrid CurtainGrid => null;
    }

    /// <summary>Walks a loop's curves in order.</summary>
    public partial class CurveLoopIterator : IEnumerator<Curve>
    {
        private readonly IList<Curve> items; private int index = -1;
        internal CurveLoopIterator(IList<Curve> curves) { items = curves; }
        public Curve Current => items[index];
        object IEnumerator.Current => Current;
        public bool MoveNext() => ++index < items.Count;
        public void Reset() => index = -1;
        public void Dispose() { }
    }

    public partial class CurveLoop
    {
        public CurveLoopIterator GetCurveLoopIterator() => new CurveLoopIterator(Items);
    }

    public partial class FamilyInstance
    {
        /// <summary>The instance this one is nested in; instances here are not nested, so none.</summary>
        public Element SuperComponent => null;
        /// <summary>The instances nested in this one; instances here hold none.</summary>
        public ICollection<ElementId> GetSubComponentIds() => new List<ElementId>();
    }

    public partial class View
    {
        /// <summary>Whether elements are isolated or hidden for the time being.</summary>
        public bool IsTemporaryHideIsolateActive() => IsInTemporaryViewMode(TemporaryViewMode.TemporaryHideIsolate);
        /// <summary>Shows only this element in the view until the temporary mode is switched off.</summary>
        public void IsolateElementTemporary(ElementId elementId) => IsolateElementsTemporary(new List<ElementId> { elementId });
    }
}

namespace Autodesk.Revit.DB.Structure
{
    public static partial class StructuralFramingUtils
    {
        /// <summary>Whether the framing's end (0 start, 1 end) may join others, as AllowJoinAtEnd/DisallowJoinAtEnd left it.</summary>
        public static bool IsJoinAllowedAtEnd(FamilyInstance familyInstance, int end)
        {
            if (!familyInstance.IsBeam || end < 0 || end > 1) throw new Exceptions.ArgumentException("Only the two ends of framing can be joined.");
            return familyInstance.JoinAllowedAtEnd[end];
        }
    }
}
