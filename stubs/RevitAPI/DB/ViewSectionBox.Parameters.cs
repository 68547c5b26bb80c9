// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 061 ElteNex's 楼层三维 (LCSWClass) and 区域三维 (QYSWClass) read and set on a 3D view: the built-in parameters
// that switch its section box on (VIEWER_BOUND_ACTIVE, the same state as IsSectionBoxActive) and its far clipping
// (VIEWER_BOUND_ACTIVE_FAR).
namespace Autodesk.Revit.DB
{
    public partial class View3D
    {
        /// <summary>Called where the view binds its built-in parameters.</summary>
        partial void BindSectionBoxParameters();
        partial void BindSectionBoxParameters()
        {
            AddBuiltIn(BuiltInParameter.VIEWER_BOUND_ACTIVE, StorageType.Integer, ParameterType.YesNo, 0,
                get: () => IsSectionBoxActive ? 1 : 0, set: v => IsSectionBoxActive = System.Convert.ToInt32(v) != 0);
            AddBuiltIn(BuiltInParameter.VIEWER_BOUND_ACTIVE_FAR, StorageType.Integer, ParameterType.YesNo, 0);
            // 015's 3D views (区域三维, 楼层三维) also switch these two on
            AddBuiltIn(BuiltInParameter.VIEWER_MODEL_CLIP_BOX_ACTIVE, StorageType.Integer, ParameterType.YesNo, 0);
            AddBuiltIn(BuiltInParameter.VIEWER_CROP_REGION, StorageType.Integer, ParameterType.YesNo, 0);
        }
    }
}
