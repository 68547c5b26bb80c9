// Stand-in for the DevExpress.XtraVerticalGrid assembly, written from this program's callers: the appearances that
// 045's SetVGridControlAppearance sets (kept without effect, as the other styling options).
using DevExpress.Utils;

namespace DevExpress.XtraVerticalGrid
{
    public partial class VGridAppearanceCollection
    {
        public AppearanceObject BandBorder { get; } = new AppearanceObject();
        public AppearanceObject HorzLine { get; } = new AppearanceObject();
        public AppearanceObject VertLine { get; } = new AppearanceObject();
        public AppearanceObject PressedRow { get; } = new AppearanceObject();
        public AppearanceObject HideSelectionRow { get; } = new AppearanceObject();
    }
}
