// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 055 PlaneDrawLib calls.
namespace Autodesk.Revit.DB
{
    public partial class XYZ
    {
        public XYZ Add(XYZ source) => this + source;
    }
}
