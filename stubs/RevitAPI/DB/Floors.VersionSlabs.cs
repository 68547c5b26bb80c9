// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// The two slab calls that the 2016 version layer hands on to (015's 自动底板装饰 and 066's ElementCreate): a foundation
// slab (a floor of a foundation-slab type, in the structural foundations) and a slab with a slope arrow (a floor of the
// document's first ordinary floor type that keeps its arrow and slope; its body stays flat here).
using System.Linq;

namespace Autodesk.Revit.Creation
{
    public partial class Document
    {
        /// <summary>A slab of the foundation-slab type on the level, in the structural foundations, its top the closed
        /// profile (at the level's height).</summary>
        public DB.Floor NewFoundationSlab(DB.CurveArray profile, DB.FloorType floorType, DB.Level level, bool structural, DB.XYZ normal)
        {
            if (floorType != null && !floorType.IsFoundationSlab) throw new Exceptions.ArgumentException("The type is not a foundation slab type.");
            var floor = NewFloor(profile, floorType, level, structural);
            floor.Category = DB.Category.Of(DB.BuiltInCategory.OST_StructuralFoundation);
            return floor;
        }

        /// <summary>A slab of the document's first ordinary floor type on the level, its top the closed profile,
        /// sloping along the arrow by the slope (rise over run); no arrow, a flat slab.</summary>
        public DB.Floor NewSlab(DB.CurveArray profile, DB.Level level, DB.Line slopedArrow, double slope, bool isStructural)
        {
            var type = _doc.Elements.Values.OfType<DB.FloorType>().FirstOrDefault(t => !t.IsFoundationSlab);
            if (type == null) throw new Exceptions.InvalidOperationException("The document has no floor type.");
            var floor = NewFloor(profile, type, level, isStructural);
            if (slopedArrow != null) { floor.SlopeArrow = slopedArrow; floor.Slope = slope; }
            return floor;
        }
    }
}

namespace Autodesk.Revit.DB
{
    public partial class Floor
    {
        /// <summary>The slope arrow and slope it was made with (NewSlab); null and 0 for a flat slab.</summary>
        internal Line SlopeArrow { get; set; }
        internal double Slope { get; set; }
    }
}
