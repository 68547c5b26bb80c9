// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 041 AZAllExecuteCommand (RabarPropertySetting) calls beyond the other parts' calls.
namespace Autodesk.Revit.DB
{
    public partial class DefinitionGroups
    {
        /// <summary>The group of that name, or null: the form `Groups.Item(name)` of the indexed property.</summary>
        public DefinitionGroup Item(string name) => get_Item(name);
    }
}
