// Stand-in for the Revit UI API (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
// What 056 ComponentFunctionLib calls: the load options the host's UI uses when a family is loaded from a command
// (a family already in the project is overwritten, its parameter values too).
using Autodesk.Revit.DB;

namespace Autodesk.Revit.UI
{
    public partial class UIDocument
    {
        public static IFamilyLoadOptions GetRevitUIFamilyLoadOptions() => new UIFamilyLoadOptions();

        private sealed class UIFamilyLoadOptions : IFamilyLoadOptions
        {
            public bool OnFamilyFound(bool familyInUse, out bool overwriteParameterValues) { overwriteParameterValues = true; return true; }
            public bool OnSharedFamilyFound(Family sharedFamily, bool familyInUse, out FamilySource source, out bool overwriteParameterValues)
            { source = FamilySource.Family; overwriteParameterValues = true; return true; }
        }
    }
}
