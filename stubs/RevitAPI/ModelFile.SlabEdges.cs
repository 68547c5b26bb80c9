// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// The model file's slab-edge types and foundation slabs (015's 筏板连接 and 升降板连接 join two slabs with slab edges
// of a type whose profile is a symbol of a profile family: <Family category="OST_ProfileFamilies"> with its <Symbol>s
// and their <Param>s, as any family). Not written back by Save (a foundation slab is saved as a <Floor>).
//
//   <SlabEdgeType id="30" name="..." profile="21"/>            a slab-edge type and its profile's symbol
//   <FoundationSlab id="8" type="7" level="2" offset="0"> CURVE ... </FoundationSlab>
//                                                              a slab of a foundation slab type (<FloorType
//                                                              foundation="true">), in the structural foundations
using System.Xml.Linq;

namespace Autodesk.Revit.DB
{
    internal static partial class ModelFile
    {
        /// <summary>The slab-edge type's profile, which the program names by number (-1012837).</summary>
        internal const BuiltInParameter SlabEdgeProfile = (BuiltInParameter)(-1012837);

        /// <summary>The element of a tag read here; null for a tag that is not.</summary>
        private static Element ReadSlabEdges(XElement x)
        {
            switch (x.Name.LocalName)
            {
                case "SlabEdgeType":
                    var t = new SlabEdgeType();
                    t.AddBuiltIn(SlabEdgeProfile, StorageType.ElementId, ParameterType.Invalid, Id(x, "profile"));
                    return t;
                case "FoundationSlab":
                    var f = new Floor(Curves(x)) { Category = Category.Of(BuiltInCategory.OST_StructuralFoundation) };
                    f.LoadTypeId(Id(x, "type"));
                    Load(f, BuiltInParameter.LEVEL_PARAM, Id(x, "level"));
                    Load(f, BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM, Len(x, "offset"));
                    return f;
                default: return null;
            }
        }
    }
}
