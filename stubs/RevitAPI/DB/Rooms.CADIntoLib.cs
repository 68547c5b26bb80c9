// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 069 CADIntoLibIxreVik's room conversion (RoomChange, RoomConfirmation) calls: a level's plan topology (the
// closed circuits that its room-bounding walls and room separation lines make), a room placed in a circuit, a room
// in every circuit that holds none (NewRooms2), and a room's geometry (its outline from its level up to its top) and
// location point. Straight bounding lines only, as for NewRoom at a point (Rooms.Boundaries.cs).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB.Architecture;

namespace Autodesk.Revit.DB
{
    /// <summary>A closed circuit of room-bounding lines on a level.</summary>
    public partial class PlanCircuit
    {
        internal readonly Document Doc;
        internal readonly Level Level;
        /// <summary>The circuit's corners (centre lines of its walls), counterclockwise.</summary>
        internal readonly List<UV> Corners;
        /// <summary>A point well inside the circuit, where a room placed in it stands.</summary>
        internal readonly UV Inner;

        internal PlanCircuit(Document doc, Level level, List<UV> corners)
        {
            Doc = doc; Level = level; Corners = corners; Inner = InnerPoint(corners);
        }

        /// <summary>The circuit's area (inside the centre lines of its walls).</summary>
        public double Area
        {
            get
            {
                double s = 0;
                for (var i = 0; i < Corners.Count; i++) { var a = Corners[i]; var b = Corners[(i + 1) % Corners.Count]; s += a.U * b.V - b.U * a.V; }
                return Math.Abs(s) / 2;
            }
        }

        public int SideNum => Corners.Count;

        /// <summary>Whether a room of the level already stands in the circuit.</summary>
        public bool IsRoomLocated =>
            Doc.Elements.Values.OfType<Room>().Any(r => r.LevelId == Level.Id && r.IsPointInRoom(new XYZ(Inner.U, Inner.V, Level.Elevation)));

        /// <summary>The middle of the widest stretch inside the polygon along a level line between two corner heights
        /// (the line that stays farthest from the sides both ways).</summary>
        private static UV InnerPoint(List<UV> poly)
        {
            var ys = poly.Select(p => p.V).Distinct().OrderBy(v => v).ToList();
            UV best = null; double bestScore = -1;
            for (var k = 0; k + 1 < ys.Count; k++)
            {
                var y = (ys[k] + ys[k + 1]) / 2;
                var xs = new List<double>();
                for (int i = 0, j = poly.Count - 1; i < poly.Count; j = i++)
                {
                    var a = poly[i]; var b = poly[j];
                    if ((a.V > y) != (b.V > y)) xs.Add(a.U + (y - a.V) * (b.U - a.U) / (b.V - a.V));
                }
                xs.Sort();
                for (var i = 0; i + 1 < xs.Count; i += 2)
                {
                    var score = Math.Min(xs[i + 1] - xs[i], ys[k + 1] - ys[k]);
                    if (score > bestScore) { bestScore = score; best = new UV((xs[i] + xs[i + 1]) / 2, y); }
                }
            }
            return best ?? poly[0];
        }
    }

    public partial class PlanCircuitSet : IEnumerable
    {
        internal readonly List<PlanCircuit> Items = new List<PlanCircuit>();
        public int Size => Items.Count;
        public bool IsEmpty => Items.Count == 0;
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    /// <summary>The closed circuits of a level's room-bounding lines, each bounded face of their plan once.</summary>
    public partial class PlanTopology
    {
        internal PlanTopology(Level level, PlanCircuitSet circuits) { Level = level; Circuits = circuits; }
        public Level Level { get; }
        public PlanCircuitSet Circuits { get; }

        private const double Tol = 1e-6;
        private static double Cross(UV a, UV b) => a.U * b.V - a.V * b.U;
        private static UV Sub(UV a, UV b) => new UV(a.U - b.U, a.V - b.V);
        private static double Dist(UV a, UV b) => Math.Sqrt((a.U - b.U) * (a.U - b.U) + (a.V - b.V) * (a.V - b.V));

        /// <summary>The level's room-bounding lines as NewRoom takes them: the location lines of the room-bounding
        /// walls that stand at its elevation and the room separation lines drawn at it.</summary>
        private static List<(UV A, UV B)> Bounds(Document doc, Level level)
        {
            var z = level.Elevation;
            var segs = new List<(UV, UV)>();
            foreach (var w in doc.Elements.Values.OfType<Wall>())
            {
                if ((w.get_Parameter(BuiltInParameter.WALL_ATTR_ROOM_BOUNDING)?.AsInteger() ?? 1) == 0) continue;
                if (!(w.Location is LocationCurve lc) || !(lc.Curve is Line line)) continue;
                if (w.BaseZ > z + 1e-6 || w.TopZ <= z + 1e-6) continue;
                segs.Add((new UV(line.GetEndPoint(0).X, line.GetEndPoint(0).Y), new UV(line.GetEndPoint(1).X, line.GetEndPoint(1).Y)));
            }
            foreach (var m in doc.Elements.Values.OfType<ModelCurve>())
            {
                if (m.Category?.Id.IntegerValue != (int)BuiltInCategory.OST_RoomSeparationLines) continue;
                if (!(m.GeometryCurve is Line line) || Math.Abs(line.GetEndPoint(0).Z - z) > 1e-6) continue;
                segs.Add((new UV(line.GetEndPoint(0).X, line.GetEndPoint(0).Y), new UV(line.GetEndPoint(1).X, line.GetEndPoint(1).Y)));
            }
            return segs.Where(s => Dist(s.Item1, s.Item2) > Tol).ToList();
        }

        /// <summary>The bounded faces of the plan that the lines make once split where they meet (dead ends dropped),
        /// each walked with its inside on the left.</summary>
        internal static PlanTopology Of(Document doc, Level level)
        {
            var segs = Bounds(doc, level);
            var nodes = new List<UV>();
            int Node(UV p)
            {
                for (var i = 0; i < nodes.Count; i++) if (Dist(nodes[i], p) < 1e-5) return i;
                nodes.Add(p); return nodes.Count - 1;
            }
            var edges = new HashSet<(int, int)>();
            foreach (var s in segs)
            {
                var d = Sub(s.B, s.A);
                var ts = new List<double> { 0, 1 };
                foreach (var o in segs)
                {
                    var e = Sub(o.B, o.A);
                    var den = Cross(d, e);
                    if (Math.Abs(den) < 1e-12) continue;
                    var t = Cross(Sub(o.A, s.A), e) / den;
                    var u = Cross(Sub(o.A, s.A), d) / den;
                    if (t > -Tol && t < 1 + Tol && u > -Tol && u < 1 + Tol) ts.Add(Math.Min(1, Math.Max(0, t)));
                }
                var ids = ts.Distinct().OrderBy(t => t).Select(t => Node(new UV(s.A.U + d.U * t, s.A.V + d.V * t))).ToList();
                for (var i = 0; i + 1 < ids.Count; i++)
                    if (ids[i] != ids[i + 1]) edges.Add(ids[i] < ids[i + 1] ? (ids[i], ids[i + 1]) : (ids[i + 1], ids[i]));
            }
            var adj = Enumerable.Range(0, nodes.Count).Select(_ => new HashSet<int>()).ToList();
            foreach (var e in edges) { adj[e.Item1].Add(e.Item2); adj[e.Item2].Add(e.Item1); }
            bool pruned;
            do
            {
                pruned = false;
                for (var i = 0; i < adj.Count; i++)
                    if (adj[i].Count == 1) { var j = adj[i].First(); adj[j].Remove(i); adj[i].Clear(); pruned = true; }
            } while (pruned);
            double Angle(int from, int to) => Math.Atan2(nodes[to].V - nodes[from].V, nodes[to].U - nodes[from].U);
            var seen = new HashSet<(int, int)>();
            var set = new PlanCircuitSet();
            for (var a = 0; a < adj.Count; a++)
                foreach (var b0 in adj[a])
                {
                    if (seen.Contains((a, b0))) continue;
                    var cycle = new List<int>();
                    int u = a, v = b0, guard = 0;
                    while (!seen.Contains((u, v)) && guard++ < 10000)
                    {
                        seen.Add((u, v)); cycle.Add(u);
                        var back = Angle(v, u);
                        var w = adj[v].Where(x => x != u || adj[v].Count == 1)
                                      .OrderBy(x => { var r = back - Angle(v, x); while (r <= 1e-12) r += 2 * Math.PI; return r; }).First();
                        u = v; v = w;
                    }
                    if (u != a || v != b0) continue;
                    var poly = cycle.Select(i => nodes[i]).ToList();
                    double area = 0;
                    for (var i = 0; i < poly.Count; i++) area += Cross(poly[i], poly[(i + 1) % poly.Count]);
                    // the unbounded face of each connected part runs clockwise
                    if (area / 2 > Tol) set.Items.Add(new PlanCircuit(doc, level, poly));
                }
            return new PlanTopology(level, set);
        }
    }

    public partial class Document
    {
        /// <summary>The plan topology of the level: its closed circuits of room-bounding lines.</summary>
        public PlanTopology get_PlanTopology(Level level)
        {
            if (level == null) throw new Exceptions.ArgumentNullException(nameof(level));
            return PlanTopology.Of(this, level);
        }
    }
}

namespace Autodesk.Revit.DB.Architecture
{
    public partial class Room
    {
        /// <summary>The room's body: its outline at its level, up to its top (the next level above).</summary>
        internal override IEnumerable<GeometryObject> BuildGeometry()
        {
            if (Outline.Count == 0) yield break;
            var (bottom, top) = HeightRange();
            var outline = Solid.Outline(Outline).Select(p => new XYZ(p.X, p.Y, bottom)).ToList();
            if (outline.Count < 3) yield break;
            var solid = Solid.Extrude(outline, new XYZ(0, 0, top - bottom));
            foreach (var face in solid.FaceList)
                face.Reference = new Reference(this) { Target = face, ElementReferenceType = ElementReferenceType.REFERENCE_TYPE_SURFACE };
            yield return solid;
        }
    }
}

namespace Autodesk.Revit.Creation
{
    public partial class Document
    {
        /// <summary>A room in the circuit, standing at a point inside it (its location), named as a new room is:
        /// its name and number. The phase is the model's one phase.</summary>
        public Room NewRoom(DB.Phase phase, DB.PlanCircuit circuit)
        {
            if (circuit == null) throw new Exceptions.ArgumentNullException(nameof(circuit));
            var room = NewRoom(circuit.Level, circuit.Inner);
            room.Location = new DB.LocationPoint(new DB.XYZ(circuit.Inner.U, circuit.Inner.V, circuit.Level.Elevation)) { Owner = room };
            if (string.IsNullOrEmpty(room.Name))
                room.LoadName(room.get_Parameter(DB.BuiltInParameter.ROOM_NAME).AsString() + " " + room.Number);
            return room;
        }

        /// <summary>A room in every circuit of the level that holds none; their ids.</summary>
        public ICollection<DB.ElementId> NewRooms2(DB.Level level)
        {
            if (level == null) throw new Exceptions.ArgumentNullException(nameof(level));
            var made = new List<DB.ElementId>();
            foreach (DB.PlanCircuit circuit in _doc.get_PlanTopology(level).Circuits)
                if (!circuit.IsRoomLocated) made.Add(NewRoom(null, circuit).Id);
            return made;
        }
    }
}
