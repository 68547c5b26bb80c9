// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 034 WeltaNia asks of it: the kind of view that a schedule is (its report windows refuse to locate an element
// while a schedule view is active).
namespace Autodesk.Revit.DB
{
    public partial class ViewSchedule : View
    {
    }
}
