// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Element utilities: copy and turn elements, geometry joins, structural framing end joins.
// A geometry join is recorded between two elements whose bodies touch; it does not cut their bodies here.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public static partial class ElementTransformUtils
    {
        /// <summary>A copy of the element, moved by <paramref name="translation"/>; returns the new id.</summary>
        public static ICollection<ElementId> CopyElement(Document document, ElementId elementToCopy, XYZ translation)
        {
            var source = document.GetElement(elementToCopy) ?? throw new Exceptions.ArgumentException("The element is not in the document.");
            var copy = source.CloneShallow();
            copy.CopyStateFrom(source);
            document.Add(copy);
            Move(copy, Transform.CreateTranslation(translation), 0);
            return new List<ElementId> { copy.Id };
        }

        /// <summary>Turns the element by <paramref name="angle"/> about <paramref name="axis"/> (right-hand rule).</summary>
        public static void RotateElement(Document document, ElementId elementToRotate, Line axis, double angle)
        {
            var e = document.GetElement(elementToRotate) ?? throw new Exceptions.ArgumentException("The element is not in the document.");
            var t = Transform.CreateRotationAtPoint(axis.Direction, angle, axis.GetEndPoint(0));
            var turn = Math.Abs(axis.Direction.Z) > 1 - 1e-9 ? angle * Math.Sign(axis.Direction.Z) : 0;
            Move(e, t, turn);
        }

        private static void Move(Element e, Transform t, double turn)
        {
            if (e.Location is LocationPoint lp)
            {
                lp.Point = t.OfPoint(lp.Point);
                if (turn != 0) lp.Turn(turn);
            }
            else if (e.Location is LocationCurve lc) lc.Curve = lc.Curve.CreateTransformed(t);
            else if (e is SketchPlane sp) sp.MoveWith(t);
            else if (e is Grid g) { var c = g.Curve; g.Document?.Journal(() => g.Curve = c); g.Curve = c.CreateTransformed(t); }
            else if (e is IndependentTag tag) { var h = tag.TagHeadPosition; tag.Document?.Journal(() => tag.TagHeadPosition = h); tag.TagHeadPosition = t.OfPoint(h); }
            else throw new Exceptions.ArgumentException("The element cannot be moved.");
        }
    }

    public static partial class JoinGeometryUtils
    {
        public static bool AreElementsJoined(Document document, Element firstElement, Element secondElement) =>
            document.Joins.Contains(Document.JoinKey(firstElement.Id.IntegerValue, secondElement.Id.IntegerValue));

        /// <summary>Joins two elements whose bodies touch or overlap.</summary>
        public static void JoinGeometry(Document document, Element firstElement, Element secondElement)
        {
            if (firstElement.Id == secondElement.Id) throw new Exceptions.ArgumentException("An element cannot be joined to itself.");
            if (AreElementsJoined(document, firstElement, secondElement)) throw new Exceptions.ArgumentException("The elements are already joined.");
            var a = firstElement.get_BoundingBox(null); var b = secondElement.get_BoundingBox(null);
            if (a == null || b == null || !a.Overlaps(b, 1e-6)) throw new Exceptions.ArgumentException("The elements are not in contact.");
            var key = Document.JoinKey(firstElement.Id.IntegerValue, secondElement.Id.IntegerValue);
            document.Journal(() => document.Joins.Remove(key));
            document.Joins.Add(key);
            SetCutter(document, key, firstElement.Id.IntegerValue);  // the first element cuts the second (Utils.GarsaFen.cs)
        }

        public static void UnjoinGeometry(Document document, Element firstElement, Element secondElement)
        {
            var key = Document.JoinKey(firstElement.Id.IntegerValue, secondElement.Id.IntegerValue);
            if (!document.Joins.Contains(key)) throw new Exceptions.ArgumentException("The elements are not joined.");
            document.Journal(() => document.Joins.Add(key));
            document.Joins.Remove(key);
        }

        public static ICollection<ElementId> GetJoinedElements(Document document, Element element)
        {
            var id = element.Id.IntegerValue;
            var result = new List<ElementId>();
            foreach (var k in document.Joins)
            {
                int a = (int)(k >> 32), b = (int)(k & 0xFFFFFFFF);
                if (a == id) result.Add(new ElementId(b)); else if (b == id) result.Add(new ElementId(a));
            }
            return result;
        }
    }
}

namespace Autodesk.Revit.DB.Structure
{
    public static partial class StructuralFramingUtils
    {
        public static void AllowJoinAtEnd(FamilyInstance familyInstance, int end) => SetEnd(familyInstance, end, true);
        public static void DisallowJoinAtEnd(FamilyInstance familyInstance, int end) => SetEnd(familyInstance, end, false);

        private static void SetEnd(FamilyInstance fi, int end, bool allowed)
        {
            if (!fi.IsBeam || end < 0 || end > 1) throw new Exceptions.ArgumentException("Only the two ends of framing can be joined.");
            var old = fi.JoinAllowedAtEnd[end];
            fi.Document.Journal(() => fi.JoinAllowedAtEnd[end] = old);
            fi.JoinAllowedAtEnd[end] = allowed;
        }
    }
}
