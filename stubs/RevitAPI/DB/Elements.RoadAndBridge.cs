// Stand-in for Autodesk Revit's API (a host program): what 029 RoadAndBridge adds. 布线 (SetDrawingClass) draws
// each line through the origin on a vertical sketch plane and then moves the sketch plane to the line's start;
// moving a sketch plane takes the plane and the model curves drawn on it along.
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class SketchPlane
    {
        /// <summary>Moves the plane and the model curves sketched on it (undone with the transaction).</summary>
        internal void MoveWith(Transform t)
        {
            var old = Plane;
            Document.Journal(() => Plane = old);
            Plane = new Plane(t.OfVector(old.XVec), t.OfVector(old.YVec), t.OfPoint(old.Origin));
            foreach (var curve in Document.Elements.Values.OfType<ModelCurve>().Where(c => c.SketchPlane == this).ToList())
                curve.MoveWith(t);
        }
    }

    public partial class ModelCurve
    {
        internal void MoveWith(Transform t)
        {
            var old = _curve;
            Document.Journal(() => _curve = old);
            _curve = old.CreateTransformed(t);
        }
    }
}
