// Stand-in for the Revit UI API (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
// What 069 CADIntoLibIxreVik calls: picking elements with a window (its pipe tags). For the example host
// (stubs/RevitHost): when its session ends, the command bindings that the session's add-ins made end with it, so a
// later session in the same process can start the add-ins again (as a new host process can).
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;

[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("RevitHost")]

namespace Autodesk.Revit.UI
{
    public partial class UIApplication
    {
        internal static void EndSession() => Bindings.Clear();
    }
}

namespace Autodesk.Revit.UI.Selection
{
    public partial class Selection
    {
        /// <summary>The user draws a window round elements: here the elements the host or a test has selected, those
        /// the filter allows. With none picked the user has cancelled (OperationCanceledException).</summary>
        public IList<Element> PickElementsByRectangle(ISelectionFilter filter, string statusPrompt)
        {
            var picked = GetElementIds().Select(_doc.GetElement).Where(e => filter == null || filter.AllowElement(e)).ToList();
            if (picked.Count == 0) throw Cancelled("The user cancelled the pick.");
            return picked;
        }
    }
}
