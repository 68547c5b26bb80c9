// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// An imported drawing's geometry as the host gives it: one GeometryInstance whose symbol geometry is the drawing in its
// own coordinates (each piece with its layer's graphics style) and whose transform is the import's (024 RevitDwgClass
// reads a linked drawing's layers so: GetDwgLayerData / TiquAll).
using System.Collections.Generic;

namespace Autodesk.Revit.DB
{
    /// <summary>The drawing of an import, as the "type" its GeometryInstance places.</summary>
    internal sealed class ImportSymbol : Element
    {
        private readonly ImportInstance _import;
        internal ImportSymbol(ImportInstance import) : base(BuiltInCategory.INVALID) { _import = import; Document = import.Document; }
        internal override IEnumerable<GeometryObject> BuildGeometry() => _import.Drawing();
    }

    public partial class ImportInstance
    {
        /// <summary>The drawing's extent in the model: its curves placed by the import's transform.</summary>
        internal override IEnumerable<XYZ> ExtentPoints()
        {
            var t = GetTransform();
            foreach (var g in Drawing())
                if (g is Curve c) foreach (var p in c.Tessellate()) yield return t.OfPoint(p);
        }
    }
}
