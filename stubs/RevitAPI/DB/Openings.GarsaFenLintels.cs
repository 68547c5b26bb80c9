// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 015's lintels (过梁: AutoGLEx through 056 GeometryClass.GetOpeningLocation2) read of a door or window in a wall:
// its sill height (the built-in id -1001361 the program reads it by: the height of its point above its level) and its
// body, a box as wide as the type's 宽度 along the host wall, as thick as the wall, from its point up by the type's 高度.
using System.Collections.Generic;

namespace Autodesk.Revit.DB
{
    public partial class FamilyInstance
    {
        /// <summary>The built-in id under which the program reads a door's or window's sill height.</summary>
        internal const BuiltInParameter SillHeight = (BuiltInParameter)(-1001361);

        private bool IsDoorOrWindow => Category?.BuiltIn == BuiltInCategory.OST_Windows || Category?.BuiltIn == BuiltInCategory.OST_Doors;

        /// <summary>A door's or window's sill height (called from BindParameters).</summary>
        internal void BindOpeningParameters()
        {
            if (!IsDoorOrWindow) return;
            AddBuiltIn(SillHeight, StorageType.Double, ParameterType.Length, 0.0, true,
                () => ((Location as LocationPoint)?.Point.Z ?? 0) - ((Document?.GetElement(LevelId) as Level)?.Elevation ?? 0));
        }

        /// <summary>The body of a door or window in a straight wall (none for other instances).</summary>
        internal IEnumerable<GeometryObject> OpeningBody()
        {
            if (!IsDoorOrWindow || !(Host is Wall wall) || !((wall.Location as LocationCurve)?.Curve is Line axis) || !(Location is LocationPoint lp)) yield break;
            double width = Symbol?.Size("宽度") ?? 0, height = Symbol?.Size("高度") ?? 0;
            if (width <= 0 || height <= 0) yield break;
            var along = new XYZ(axis.Direction.X, axis.Direction.Y, 0).Normalize() * (width / 2);
            var across = XYZ.BasisZ.CrossProduct(along).Normalize() * (wall.Width / 2);
            var c = lp.Point;
            yield return Solid.Extrude(new List<XYZ> { c - along - across, c + along - across, c + along + across, c - along + across }, new XYZ(0, 0, height));
        }
    }
}
