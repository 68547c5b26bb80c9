// Stand-in for the Revit API UI (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
// What 024 FuncIxreVik calls: picking one object, a point or a box in the view. Only elements can be picked here
// (the first selected one the filter allows; a point on it is the start of its first drawn piece, 036); a point or a
// box can't be dragged here, so those picks are cancelled as an empty pick is (a point queued with QueuePoints,
// UI.PlaneDrawLib.cs, is taken first).
using System.Linq;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.UI.Selection
{
    public enum PickBoxStyle { Enclosing = 0, Crossing = 1, Directional = 2 }

    /// <summary>The two corners of a picked box.</summary>
    public partial class PickedBox
    {
        public XYZ Min { get; set; }
        public XYZ Max { get; set; }
    }

    public partial class Selection
    {
        /// <summary>The user picks one object: the next queued pick, else the first selected element the filter allows;
        /// none: cancelled.</summary>
        public Reference PickObject(ObjectType objectType, ISelectionFilter selectionFilter, string statusPrompt)
        {
            if (objectType == ObjectType.Face || objectType == ObjectType.Edge) return PickPiece(objectType, selectionFilter);   // a face or edge (UI.FacePicks.cs)
            var e = NextPick(selectionFilter);   // queued picks, else the selection (UI.BridgeModelChange.cs)
            if (e == null) throw Cancelled("The user cancelled the pick.");
            // a point on the element: where a pick without a pointer lands (Elements.BridgeModelChange.cs)
            return Clicked(objectType == ObjectType.PointOnElement ? Reference.PointOn(e) : new Reference(e));   // where the user clicked, when queued (UI.QueuedClicks.cs)
        }
        public Reference PickObject(ObjectType objectType, string statusPrompt) => PickObject(objectType, null, statusPrompt);
        public Reference PickObject(ObjectType objectType) => PickObject(objectType, null, "");

        public XYZ PickPoint() => PickPoint("");
        public XYZ PickPoint(string statusPrompt) =>
            NextPoint() ?? throw Cancelled("No point was picked.");

        public PickedBox PickBox(PickBoxStyle style) => PickBox(style, "");
        public PickedBox PickBox(PickBoxStyle style, string statusPrompt) =>
            NextBox() ?? throw Cancelled("No box was picked.");   // a box queued with QueueBoxes (UI.QueuedBoxes.cs)
    }
}
