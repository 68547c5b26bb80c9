// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 025 CheckRvt's model check calls: the phase an element was made in, and the rooms a door or window opens from
// and to, and stands in. The models here have one phase, so an element's room is the same in every phase.
using System.Linq;
using System.Runtime.CompilerServices;
using Autodesk.Revit.DB.Architecture;

namespace Autodesk.Revit.DB
{
    /// <summary>A phase of the project.</summary>
    public partial class Phase : Element
    {
        internal Phase() : base(BuiltInCategory.INVALID) { }
    }

    public partial class Element
    {
        /// <summary>The phase the element was made in (the models here name none).</summary>
        public ElementId CreatedPhaseId { get; internal set; } = ElementId.InvalidElementId;
    }

    public partial class FamilyInstance
    {
        /// <summary>The room the instance stands in (at its location point), or Nothing.</summary>
        public Room Room => RoomAt(0);
        /// <summary>The room on the side of the host that the instance faces away from, or Nothing.</summary>
        public Room FromRoom => RoomAt(-1);
        /// <summary>The room on the side of the host that the instance faces, or Nothing.</summary>
        public Room ToRoom => RoomAt(1);

        private Room RoomAt(int side)
        {
            if (!(Location is LocationPoint lp) || Document == null) return null;
            var reach = ((Host as Wall)?.Width ?? 0) / 2 + 0.5;
            var at = lp.Point + FacingOrientation.Multiply(side * reach);
            return Document.Elements.Values.OfType<Room>().FirstOrDefault(r => r.IsPointInRoom(at));
        }
    }
}

namespace Autodesk.Revit.DB.Architecture
{
    public partial class Room
    {
        /// <summary>The room in the given phase (the phase-taking forms FromRoom(phase), Room(phase) of an instance):
        /// with one phase, the room itself.</summary>
        [IndexerName("InPhase")]
        public Room this[Phase phase] => this;
    }
}
