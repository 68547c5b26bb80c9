// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Dimension types: their system family (kept in the model file as <DimensionType family="...">) and the document's
// default linear dimension type, which a new linear dimension takes (with its leader off); a linear dimension's extent;
// a view's visual style parameter; the extent of a line-based instance without a body (a detail component) and of a
// title block (its insertion point: the shipped title-block families are blank placeholders); a bar
// type's diameter (a bar reads it as 钢筋直径).
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class DimensionType
    {
        /// <summary>The system family of linear dimension types, as the host names it in its Chinese edition.</summary>
        internal const string LinearFamily = "线性尺寸标注样式";
        internal string StyleFamily = LinearFamily;

        /// <summary>The system family the type belongs to (线性尺寸标注样式 for a linear one).</summary>
        public new string FamilyName => StyleFamily;
    }

    public partial class View
    {
        /// <summary>Gives the view its visual style parameter (MODEL_GRAPHICS_STYLE): reading it reads DisplayStyle,
        /// setting it sets DisplayStyle.</summary>
        internal void BindDisplayStyleParameter() =>
            AddBuiltIn(BuiltInParameter.MODEL_GRAPHICS_STYLE, StorageType.Integer, ParameterType.Integer, null, false,
                       () => (int)DisplayStyle, v => DisplayStyle = (DisplayStyle)System.Convert.ToInt32(v, System.Globalization.CultureInfo.InvariantCulture));
    }

    public partial class FamilyInstance
    {
        /// <summary>A line-based instance without a body of its own (a detail component) spans its location line; a
        /// title block without one, its insertion point.</summary>
        internal override IEnumerable<XYZ> ExtentPoints()
        {
            var points = base.ExtentPoints().ToList();
            if (points.Count > 0) return points;
            if (Location is LocationCurve lc) return lc.Curve.Tessellate();
            return Category?.BuiltIn == BuiltInCategory.OST_TitleBlocks && Location is LocationPoint lp ? new List<XYZ> { lp.Point } : points;
        }
    }

    public partial class Dimension
    {
        /// <summary>A new linear dimension: of the document's default linear type, with its leader (引线) off.</summary>
        internal void TakeLinearDefaults(Document doc)
        {
            LoadTypeId(doc.DefaultLinearDimensionTypeId);
            AddParameter("引线", StorageType.Integer, ParameterType.YesNo, 0);
        }

        /// <summary>A linear dimension spans its line between the feet of its referenced points.</summary>
        internal override IEnumerable<XYZ> ExtentPoints()
        {
            var line = Curve as Line;
            if (line == null) return Enumerable.Empty<XYZ>();
            return References.Cast<Reference>().Select(r => r.GlobalPoint).Where(p => p != null)
                .Select(p => line.Origin + line.Direction * (p - line.Origin).DotProduct(line.Direction)).ToList();
        }
    }

    public partial class Document
    {
        /// <summary>The default linear dimension type: the first of the document's linear dimension types, or an
        /// invalid id when it has none.</summary>
        internal ElementId DefaultLinearDimensionTypeId =>
            Elements.Values.OfType<DimensionType>().FirstOrDefault(t => t.FamilyName == DimensionType.LinearFamily)?.Id ?? ElementId.InvalidElementId;
    }
}

namespace Autodesk.Revit.DB.Structure
{
    public partial class RebarBarType
    {
        private double _diameter;
        /// <summary>The bar's diameter (feet).</summary>
        public double BarDiameter
        {
            get => _diameter;
            set { var old = _diameter; Document?.Journal(() => _diameter = old); _diameter = value; }
        }
    }
}
