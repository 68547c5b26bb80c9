// Stand-in for the Revit UI API (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
// Picking a face or an edge of an element's body (015's 选面装饰 picks wall and slab faces, 068's rebar tags pick a
// face). There is no pointer here: the elements picked are taken as element picks take them (queued, else the
// selection), and the point of each click as the host or a test queues it (QueueClicks, UI.QueuedClicks.cs; or QueuePicks
// with points, UI.WelreMexJobs.cs). The pick gives the face of the element's body that the click lies on (the nearest
// one to it), or the edge nearest to it; without a point, the body's first face or edge; an element without a body (a
// level, a reference plane) is a plane itself, and the pick gives the element. The face is one of those that
// get_Geometry with ComputeReferences gives, with its reference, so GetGeometryObjectFromReference gives that face back.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.UI.Selection
{
    public partial class Selection
    {
        /// <summary>One face or edge picked (ObjectType.Face or Edge); none: cancelled.</summary>
        internal Reference PickPiece(ObjectType objectType, ISelectionFilter filter)
        {
            var e = NextPick(filter);   // queued picks, else the selection (UI.BridgeModelChange.cs)
            if (e == null) throw Cancelled("The user cancelled the pick.");
            var at = _clicks != null && _clicks.Count > 0 ? _clicks.Dequeue() : null;
            return PieceOf(e, objectType, at, filter) ?? throw Cancelled("The user cancelled the pick.");
        }

        /// <summary>Several faces or edges picked at once: one on each element the user picks (the selection, else the
        /// queued picks; an element queued twice, at two points, gives two); none: cancelled.</summary>
        internal IList<Reference> PickPieces(ObjectType objectType, ISelectionFilter filter)
        {
            var elements = GetElementIds().Select(_doc.GetElement).Where(e => filter == null || filter.AllowElement(e)).ToList();
            var queued = elements.Count == 0 && _picks != null;
            if (queued) elements = _picks.Select(_doc.GetElement).Where(e => e != null && (filter == null || filter.AllowElement(e))).ToList();
            var picked = new List<Reference>();
            foreach (var e in elements)
            {
                XYZ at = queued && _clicks != null && _clicks.Count > 0 ? _clicks.Dequeue() : null;
                if (at == null && _pickedAt != null) _pickedAt.TryGetValue(e.Id.IntegerValue, out at);
                var r = PieceOf(e, objectType, at, filter);
                if (r != null) picked.Add(r);
            }
            if (queued) { _picks.Clear(); _pickedAt = null; }
            if (picked.Count == 0) throw Cancelled("The user cancelled the pick.");
            return picked;
        }

        /// <summary>The face (or edge) of the element's body at the point, as a reference; null when the element has
        /// none or the filter refuses it.</summary>
        private static Reference PieceOf(Element e, ObjectType objectType, XYZ at, ISelectionFilter filter)
        {
            var faces = (e.get_Geometry(new Options { ComputeReferences = true }) ?? Enumerable.Empty<GeometryObject>())
                .OfType<Solid>().SelectMany(s => s.FaceList).ToList();
            Reference r;
            if (objectType == ObjectType.Face)
            {
                var face = at == null ? faces.FirstOrDefault()
                    : faces.OrderBy(f => f.ContainsInPlane(at - f.Plane.Normal * f.Plane.SignedDistanceTo(at), -1e-6) ? 0 : 1)
                           .ThenBy(f => Math.Abs(f.Plane.SignedDistanceTo(at))).FirstOrDefault();
                if (face == null) return Plain(e, at, filter);
                r = face.Reference;
                r.GlobalPoint = at == null ? null : at - face.Plane.Normal * face.Plane.SignedDistanceTo(at);
            }
            else
            {
                var edges = faces.SelectMany(f => f.Loops.Items.SelectMany(l => l.Items)).Distinct().ToList();
                var edge = at == null ? edges.FirstOrDefault() : edges.OrderBy(d => Distance(d, at)).FirstOrDefault();
                if (edge == null) return Plain(e, at, filter);
                r = edge.Reference;
                r.GlobalPoint = at;
            }
            return filter == null || filter.AllowReference(r, r.GlobalPoint) ? r : null;
        }

        /// <summary>An element without a body: the element itself, at the click.</summary>
        private static Reference Plain(Element e, XYZ at, ISelectionFilter filter)
        {
            var r = new Reference(e) { GlobalPoint = at };
            return filter == null || filter.AllowReference(r, at) ? r : null;
        }

        private static double Distance(Edge edge, XYZ p)
        {
            var d = edge.P1 - edge.P0; var l2 = d.DotProduct(d);
            var t = l2 < 1e-18 ? 0 : Math.Max(0, Math.Min(1, (p - edge.P0).DotProduct(d) / l2));
            return (edge.P0 + d * t).DistanceTo(p);
        }
    }
}
