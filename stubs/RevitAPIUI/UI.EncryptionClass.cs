// Stand-in for the Revit UI API (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
// What 054 EncryptionClass calls: the external command contract and picking several elements.
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.UI
{
    public enum Result { Failed = -1, Succeeded = 0, Cancelled = 1 }

    /// <summary>A command the host runs from its ribbon.</summary>
    public partial interface IExternalCommand
    {
        Result Execute(ExternalCommandData commandData, ref string message, ElementSet elements);
    }
}

namespace Autodesk.Revit.UI.Selection
{
    public enum ObjectType { Nothing = 0, Element = 1, PointOnElement = 2, Edge = 3, Face = 4, LinkedElement = 5 }

    public partial class Selection
    {
        /// <summary>The user picks elements and finishes: here the elements the host or a test has selected, those
        /// the filter allows, else those queued (UI.WelreMexJobs.cs). With none picked the user has cancelled (OperationCanceledException).</summary>
        public IList<Reference> PickObjects(ObjectType objectType, ISelectionFilter selectionFilter, string statusPrompt)
        {
            if (objectType == ObjectType.Face || objectType == ObjectType.Edge) return PickPieces(objectType, selectionFilter);   // faces or edges (UI.FacePicks.cs)
            var picked = GetElementIds().Select(_doc.GetElement).Where(e => selectionFilter == null || selectionFilter.AllowElement(e))
                .Select(e => new Reference(e)).ToList();
            if (picked.Count == 0) picked = TakeQueuedPicks(selectionFilter);
            if (picked.Count == 0) throw Cancelled("The user cancelled the pick.");
            return picked;
        }
    }
}
