// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 013 DigitalModelingLib calls: a railing's host (whether it has one, removing it, and which elements may host it).
using Autodesk.Revit.DB;

namespace Autodesk.Revit.DB.Architecture
{
    public partial class Railing
    {
        /// <summary>Whether the railing stands on a host (a floor, stairs, a ramp…).</summary>
        public bool HasHost => HostId != null && HostId != ElementId.InvalidElementId;

        /// <summary>Frees the railing from its host (inside a transaction).</summary>
        public void RemoveHost() { HostId = ElementId.InvalidElementId; }

        /// <summary>Whether the element may host the railing: a floor, stairs or a ramp of the same document.</summary>
        public bool RailingCanBeHostedByElement(ElementId hostId)
        {
            var host = Document?.GetElement(hostId);
            if (host == null) return false;
            if (host is Floor) return true;
            var cat = host.Category?.Id?.IntegerValue;
            return cat == (int)BuiltInCategory.OST_Stairs || cat == (int)BuiltInCategory.OST_Ramps;
        }
    }
}
