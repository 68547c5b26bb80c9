// Stand-in for the Revit API UI (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
namespace Autodesk.Revit.UI
{
    public partial class UIDocument
    {
        /// <summary>Asks the user where to save the document. The stand-in has no user to answer, so the document
        /// keeps its path (a never-saved one stays without a path).</summary>
        public void SaveAs() { }
    }
}
