// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 015 GarsaFen's room commands (修改房间名称 ChangeRoomName, the room-finish windows) call: a room placed at a
// point of a level, bounded by the room-bounding walls and the room separation lines around it; room tags; whether
// a point lies in a room. Straight boundaries only (an arc wall bounds no room here); islands inside a room are
// not cut out of it. Besides: naming a direct shape, a curve loop's length, a type's preview picture (none kept).
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB.Architecture;

namespace Autodesk.Revit.DB
{
    /// <summary>The id of an element of this document or of a linked one (here always of this document).</summary>
    public partial class LinkElementId
    {
        public LinkElementId(ElementId hostElementId) { HostElementId = hostElementId ?? throw new Exceptions.ArgumentNullException(nameof(hostElementId)); }
        public ElementId HostElementId { get; }
        public ElementId LinkInstanceId => ElementId.InvalidElementId;
        public ElementId LinkedElementId => ElementId.InvalidElementId;
    }

    public partial class DirectShape
    {
        /// <summary>Names the shape (its Name).</summary>
        public void SetName(string name) => Name = name ?? "";
    }

    public partial class CurveLoop
    {
        /// <summary>The loop's length: the sum of its curves' lengths.</summary>
        public double GetExactLength() => Items.Sum(c => c.Length);
    }
}

namespace Autodesk.Revit.DB.Architecture
{
    public partial class Room
    {
        /// <summary>The room's lower and upper height: its level's elevation up to the next level above (8 ft above
        /// it when there is none).</summary>
        internal (double Bottom, double Top) HeightRange()
        {
            var level = Level;
            var z = level?.Elevation ?? 0;
            var above = Document?.Elements.Values.OfType<Level>().Where(l => l.Elevation > z + 1e-9).Select(l => l.Elevation).DefaultIfEmpty(z + 8).Min() ?? z + 8;
            return (z, above);
        }

        /// <summary>Whether the point lies in the room: inside its outline in plan, between its bottom and top.</summary>
        public bool IsPointInRoom(XYZ point)
        {
            if (point == null) throw new Exceptions.ArgumentNullException(nameof(point));
            if (Outline.Count == 0) return false;
            var (bottom, top) = HeightRange();
            if (point.Z < bottom - 1e-9 || point.Z > top + 1e-9) return false;
            return RoomBoundary.Inside(Solid.Outline(Outline).Select(p => new UV(p.X, p.Y)).ToList(), new UV(point.X, point.Y));
        }
    }

    /// <summary>A room's tag in a plan view, at a point: a tag of the room (the program's callers take it as an
    /// IndependentTag, as releases before the spatial-element tags did).</summary>
    public partial class RoomTag : IndependentTag
    {
        internal RoomTag(ElementId roomId, XYZ head) : base(roomId, head, false, TagOrientation.Horizontal)
        {
            Category = Category.Of(BuiltInCategory.OST_RoomTags);
            TaggedLocalRoomId = roomId;
            Location = new LocationPoint(head) { Owner = this };
        }
        public ElementId TaggedLocalRoomId { get; }
        public Room Room => Document?.GetElement(TaggedLocalRoomId) as Room;
        internal override bool DependsOn(ElementId id) => base.DependsOn(id) || OwnerViewId == id || TaggedLocalRoomId == id;
    }

    /// <summary>Passes room tags.</summary>
    public partial class RoomTagFilter : ElementSlowFilter
    {
        public RoomTagFilter() { }
        internal override bool Passes(Element e) => e is RoomTag;
    }

    /// <summary>The closed region round a point that the room-bounding lines of a level make.</summary>
    internal static class RoomBoundary
    {
        private const double Tol = 1e-6;

        private sealed class Seg { public UV A, B; public double HalfWidth; }

        /// <summary>Whether p lies inside the polygon (even-odd rule).</summary>
        internal static bool Inside(IList<UV> poly, UV p)
        {
            var inside = false;
            for (int i = 0, j = poly.Count - 1; i < poly.Count; j = i++)
            {
                var a = poly[i]; var b = poly[j];
                if ((a.V > p.V) != (b.V > p.V) && p.U < (b.U - a.U) * (p.V - a.V) / (b.V - a.V) + a.U) inside = !inside;
            }
            return inside;
        }

        private static double Area(IList<UV> poly)
        {
            double s = 0;
            for (int i = 0; i < poly.Count; i++) { var a = poly[i]; var b = poly[(i + 1) % poly.Count]; s += a.U * b.V - b.U * a.V; }
            return s / 2;
        }

        /// <summary>The room-bounding lines at the level: the location lines of the room-bounding walls that stand at
        /// its elevation (with half their width) and the room separation lines drawn at it.</summary>
        private static List<Seg> Bounds(Document doc, Level level)
        {
            var z = level.Elevation;
            var segs = new List<Seg>();
            foreach (var w in doc.Elements.Values.OfType<Wall>())
            {
                if ((w.get_Parameter(BuiltInParameter.WALL_ATTR_ROOM_BOUNDING)?.AsInteger() ?? 1) == 0) continue;
                if (!(w.Location is LocationCurve lc) || !(lc.Curve is Line line)) continue;
                if (w.BaseZ > z + 1e-6 || w.TopZ <= z + 1e-6) continue;
                segs.Add(new Seg { A = new UV(line.GetEndPoint(0).X, line.GetEndPoint(0).Y), B = new UV(line.GetEndPoint(1).X, line.GetEndPoint(1).Y), HalfWidth = w.Width / 2 });
            }
            foreach (var m in doc.Elements.Values.OfType<ModelCurve>())
            {
                if (m.Category?.Id.IntegerValue != (int)BuiltInCategory.OST_RoomSeparationLines) continue;
                if (!(m.GeometryCurve is Line line) || Math.Abs(line.GetEndPoint(0).Z - z) > 1e-6) continue;
                segs.Add(new Seg { A = new UV(line.GetEndPoint(0).X, line.GetEndPoint(0).Y), B = new UV(line.GetEndPoint(1).X, line.GetEndPoint(1).Y) });
            }
            return segs.Where(s => Dist(s.A, s.B) > Tol).ToList();
        }

        private static double Dist(UV a, UV b) => Math.Sqrt((a.U - b.U) * (a.U - b.U) + (a.V - b.V) * (a.V - b.V));
        private static double Cross(UV a, UV b) => a.U * b.V - a.V * b.U;
        private static UV Sub(UV a, UV b) => new UV(a.U - b.U, a.V - b.V);

        /// <summary>The room's outline at the level round the point: the smallest closed region of the bounding lines
        /// holding it, each side moved in to the face of its wall; null when no region holds the point.</summary>
        internal static List<Curve> Around(Document doc, Level level, UV point)
        {
            var segs = Bounds(doc, level);
            // split every line where another meets it
            var nodes = new List<UV>();
            int Node(UV p)
            {
                for (var i = 0; i < nodes.Count; i++) if (Dist(nodes[i], p) < 1e-5) return i;
                nodes.Add(p); return nodes.Count - 1;
            }
            var edges = new Dictionary<(int, int), double>();
            foreach (var s in segs)
            {
                var d = Sub(s.B, s.A);
                var ts = new List<double> { 0, 1 };
                foreach (var o in segs)
                {
                    if (ReferenceEquals(o, s)) continue;
                    var e = Sub(o.B, o.A);
                    var den = Cross(d, e);
                    if (Math.Abs(den) < 1e-12) continue;
                    var t = Cross(Sub(o.A, s.A), e) / den;
                    var u = Cross(Sub(o.A, s.A), d) / den;
                    if (t > -Tol && t < 1 + Tol && u > -Tol && u < 1 + Tol) ts.Add(Math.Min(1, Math.Max(0, t)));
                }
                var ids = ts.Distinct().OrderBy(t => t).Select(t => Node(new UV(s.A.U + d.U * t, s.A.V + d.V * t))).ToList();
                for (var i = 0; i + 1 < ids.Count; i++)
                {
                    if (ids[i] == ids[i + 1]) continue;
                    var key = ids[i] < ids[i + 1] ? (ids[i], ids[i + 1]) : (ids[i + 1], ids[i]);
                    edges[key] = edges.TryGetValue(key, out var h) ? Math.Max(h, s.HalfWidth) : s.HalfWidth;
                }
            }
            // drop dead ends
            var adj = Enumerable.Range(0, nodes.Count).Select(_ => new HashSet<int>()).ToList();
            foreach (var e in edges.Keys) { adj[e.Item1].Add(e.Item2); adj[e.Item2].Add(e.Item1); }
            bool pruned;
            do
            {
                pruned = false;
                for (var i = 0; i < adj.Count; i++)
                    if (adj[i].Count == 1) { var j = adj[i].First(); adj[j].Remove(i); adj[i].Clear(); pruned = true; }
            } while (pruned);
            // walk each region with its inside on the left
            double Angle(int from, int to) => Math.Atan2(nodes[to].V - nodes[from].V, nodes[to].U - nodes[from].U);
            var seen = new HashSet<(int, int)>();
            List<int> best = null; double bestArea = double.MaxValue;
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
                        // the next side turns least clockwise from the way back
                        var w = adj[v].Where(x => x != u || adj[v].Count == 1)
                                      .OrderBy(x => { var r = back - Angle(v, x); while (r <= 1e-12) r += 2 * Math.PI; return r; }).First();
                        u = v; v = w;
                    }
                    if (u != a || v != b0) continue;
                    var poly = cycle.Select(i => nodes[i]).ToList();
                    var area = Area(poly);
                    if (area > Tol && area < bestArea && Inside(poly, point)) { best = cycle; bestArea = area; }
                }
            if (best == null) return null;
            // each side moved in by its wall's half width; corners where the moved sides meet
            var n = best.Count;
            var lines = new List<(UV P, UV D)>();
            for (var i = 0; i < n; i++)
            {
                int p = best[i], q = best[(i + 1) % n];
                var key = p < q ? (p, q) : (q, p);
                var d = Sub(nodes[q], nodes[p]); var len = Dist(nodes[q], nodes[p]);
                var dir = new UV(d.U / len, d.V / len);
                var left = new UV(-dir.V, dir.U);
                var h = edges[key];
                var start = new UV(nodes[p].U + left.U * h, nodes[p].V + left.V * h);
                if (lines.Count > 0 && Math.Abs(Cross(lines[lines.Count - 1].D, dir)) < 1e-9 && Math.Abs(Cross(Sub(start, lines[lines.Count - 1].P), dir)) < 1e-9) continue;
                lines.Add((start, dir));
            }
            if (lines.Count > 1 && Math.Abs(Cross(lines[0].D, lines[lines.Count - 1].D)) < 1e-9 && Math.Abs(Cross(Sub(lines[0].P, lines[lines.Count - 1].P), lines[0].D)) < 1e-9)
                lines.RemoveAt(0);
            var corners = new List<XYZ>();
            for (var i = 0; i < lines.Count; i++)
            {
                var a = lines[(i + lines.Count - 1) % lines.Count]; var b = lines[i];
                var t = Cross(Sub(b.P, a.P), b.D) / Cross(a.D, b.D);
                corners.Add(new XYZ(a.P.U + a.D.U * t, a.P.V + a.D.V * t, level.Elevation));
            }
            var outline = new List<Curve>();
            for (var i = 0; i < corners.Count; i++) outline.Add(Line.CreateBound(corners[i], corners[(i + 1) % corners.Count]));
            return outline;
        }
    }
}

namespace Autodesk.Revit.Creation
{
    public partial class Document
    {
        /// <summary>A room on the level at the point, bounded by the walls and room separation lines round it; the
        /// next free number. Throws when the point is in no closed region or a room of the level already holds it.</summary>
        public Room NewRoom(DB.Level level, DB.UV point)
        {
            if (level == null || point == null) throw new Exceptions.ArgumentNullException(level == null ? "level" : "point");
            var at = new DB.XYZ(point.U, point.V, level.Elevation);
            if (_doc.Elements.Values.OfType<Room>().Any(r => r.LevelId == level.Id && r.IsPointInRoom(at)))
                throw new Exceptions.ArgumentException("A room already stands at the point.");
            var outline = RoomBoundary.Around(_doc, level, point)
                          ?? throw new Exceptions.InvalidOperationException("The point is not enclosed by room-bounding elements.");
            var number = _doc.Elements.Values.OfType<Room>().Select(r => int.TryParse(r.Number, out var k) ? k : 0).DefaultIfEmpty(0).Max() + 1;
            var room = new Room(outline); room.Location = new DB.LocationPoint(at) { Owner = room };   // placed at the point
            _doc.Add(room);
            room.get_Parameter(DB.BuiltInParameter.ROOM_LEVEL_ID).Set(level.Id);
            room.get_Parameter(DB.BuiltInParameter.ROOM_NUMBER).Set(number.ToString());
            return room;
        }

        /// <summary>A tag of the room at the point, in the plan view.</summary>
        public RoomTag NewRoomTag(DB.LinkElementId roomId, DB.UV point, DB.ElementId viewId)
        {
            if (roomId == null || point == null) throw new Exceptions.ArgumentNullException(roomId == null ? "roomId" : "point");
            var room = _doc.GetElement(roomId.HostElementId) as Room ?? throw new Exceptions.ArgumentException("The id is not a room's.");
            var view = viewId == null ? null : _doc.GetElement(viewId) as DB.ViewPlan;
            if (viewId != null && viewId != DB.ElementId.InvalidElementId && view == null)
                throw new Exceptions.ArgumentException("A room can be tagged in a plan view only.");
            var tag = new RoomTag(room.Id, new DB.XYZ(point.U, point.V, room.Level?.Elevation ?? 0));
            if (view != null) tag.OwnerViewId = view.Id;
            return _doc.Add(tag);
        }

        /// <summary>Room separation lines along the curves, in the sketch plane; they bound rooms as walls do.</summary>
        public DB.ModelCurveArray NewRoomBoundaryLines(DB.SketchPlane sketchPlane, DB.CurveArray curves, DB.View view)
        {
            var made = Curves.Models(_doc, curves, sketchPlane);
            foreach (DB.ModelCurve m in made) m.Category = DB.Category.Of(DB.BuiltInCategory.OST_RoomSeparationLines);
            return made;
        }
    }
}

namespace Autodesk.Revit.DB
{
    public partial class FamilySymbol
    {
        /// <summary>The type's preview picture at the size: null, as for a type without one (this host keeps no
        /// previews).</summary>
        public System.Drawing.Bitmap GetPreviewImage(System.Drawing.Size size) => null;
    }
}

namespace Autodesk.Revit.DB
{
    // What 015's view-style command (SetTheView) sets: pinned elements and the view's hiding of model categories.
    public partial class Element
    {
        private bool _pinned;
        /// <summary>Whether the element is pinned in place.</summary>
        public bool Pinned
        {
            get => _pinned;
            set { var old = _pinned; Document?.Journal(() => _pinned = old); _pinned = value; }
        }
    }

    public partial class View
    {
        private bool _modelHidden;
        /// <summary>Whether the view hides all model categories.</summary>
        public bool AreModelCategoriesHidden
        {
            get => _modelHidden;
            set { var old = _modelHidden; Document?.Journal(() => _modelHidden = old); _modelHidden = value; }
        }
    }
}
