// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 055 PlaneDrawLib's 图层管理 (CompSet's schemes applied to views) calls: whether an element's surface fill
// patterns (foreground and background) show in a view's overrides.
namespace Autodesk.Revit.DB
{
    public partial class OverrideGraphicSettings
    {
        public bool IsProjectionFillPatternVisible { get; private set; } = true;
        public bool IsSurfaceBackgroundPatternVisible { get; private set; } = true;
        public OverrideGraphicSettings SetProjectionFillPatternVisible(bool fillPatternVisible) { IsProjectionFillPatternVisible = fillPatternVisible; return this; }
        public OverrideGraphicSettings SetSurfaceBackgroundPatternVisible(bool fillPatternVisible) { IsSurfaceBackgroundPatternVisible = fillPatternVisible; return this; }
    }
}
