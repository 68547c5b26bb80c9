// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// The model file's roof types (015's 屋面 places footprint roofs of a roof type). Not written back by Save.
//
//   <RoofType id="11" name="WM1"/>        a roof type
using System.Xml.Linq;

namespace Autodesk.Revit.DB
{
    internal static partial class ModelFile
    {
        /// <summary>The element of a tag read here; null for a tag that is not.</summary>
        private static Element ReadRoofTypes(XElement x) => x.Name.LocalName == "RoofType" ? new RoofType() : null;
    }
}
