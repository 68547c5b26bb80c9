// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 015 GarsaFen's model check (InspectClass) sets on a wall's location line: how each end joins (JoinType(0),
// JoinType(1)), kept per end.
namespace Autodesk.Revit.DB
{
    public enum JoinType { Abut, Miter, SquareOff }

    public partial class LocationCurve
    {
        private EndJoinTypes _joinTypes;
        public EndJoinTypes JoinType => _joinTypes ?? (_joinTypes = new EndJoinTypes());
    }

    /// <summary>The join type at end 0 and end 1 of a location line (indexed, as the API's JoinType[end]).</summary>
    public class EndJoinTypes
    {
        private readonly DB.JoinType[] _ends = { DB.JoinType.Abut, DB.JoinType.Abut };
        public DB.JoinType this[int end]
        {
            get => _ends[end];
            set
            {
                if (end < 0 || end > 1) throw new Exceptions.ArgumentOutOfRangeException("end");
                _ends[end] = value;
            }
        }
    }
}
