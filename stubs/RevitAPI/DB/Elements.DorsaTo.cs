// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 012 DorsaTo (RingAndCasingClass) and 041 call: an arc on a plane, the GUID of a new shared parameter, the
// groups of a shared parameter file as a typed list, and whether the model is workshared.
using System.Collections.Generic;

namespace Autodesk.Revit.DB
{
    public partial class Arc
    {
        /// <summary>The arc on the plane about its origin, from <paramref name="startAngle"/> to <paramref name="endAngle"/>
        /// (radians, measured from the plane's X direction).</summary>
        public static Arc Create(Plane plane, double radius, double startAngle, double endAngle) =>
            Create(plane.Origin, radius, startAngle, endAngle, plane.XVec, plane.YVec);
    }

    public partial class ExternalDefinitionCreationOptions
    {
        /// <summary>The shared parameter's GUID (empty: a new one is made).</summary>
        public System.Guid GUID { get; set; }
    }

    public partial class DefinitionGroups : IEnumerable<DefinitionGroup>
    {
        IEnumerator<DefinitionGroup> IEnumerable<DefinitionGroup>.GetEnumerator() => Items.GetEnumerator();
    }
}

namespace Autodesk.Revit.DB
{
    public partial class Document
    {
        /// <summary>Whether the model is shared among users (worksharing): model files here never are.</summary>
        public bool IsWorkshared => false;
    }
}
