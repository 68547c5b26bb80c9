// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 031 RebarComponenProper calls: the hook type and hook side of each end of a bar.
namespace Autodesk.Revit.DB.Structure
{
    public partial class Rebar
    {
        internal readonly ElementId[] HookTypeIds = { ElementId.InvalidElementId, ElementId.InvalidElementId };
        internal readonly RebarHookOrientation[] HookOrientations = { RebarHookOrientation.Left, RebarHookOrientation.Left };

        /// <summary>The hook type of end 0 (start) or 1 (end); InvalidElementId for no hook.</summary>
        public ElementId GetHookTypeId(int end)
        {
            if (end != 0 && end != 1) throw new Exceptions.ArgumentOutOfRangeException("end");
            return HookTypeIds[end];
        }

        /// <summary>Sets the side the hook of end 0 (start) or 1 (end) turns to.</summary>
        public void SetHookOrientation(int end, RebarHookOrientation orientation)
        {
            if (end != 0 && end != 1) throw new Exceptions.ArgumentOutOfRangeException("end");
            var old = HookOrientations[end];
            Document?.Journal(() => HookOrientations[end] = old);
            HookOrientations[end] = orientation;
        }
    }
}
