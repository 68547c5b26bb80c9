// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 015 GarsaFen's room-finish window (房间装饰布置: 识别装饰表 and the Excel import) reads of a type: its type name
// (ALL_MODEL_TYPE_NAME) and family name (ALL_MODEL_FAMILY_NAME), read-only, showing the type's own state, a copy's too.
namespace Autodesk.Revit.DB
{
    public partial class ElementType
    {
        internal void BindTypeNames()
        {
            AddBuiltIn(BuiltInParameter.ALL_MODEL_TYPE_NAME, StorageType.String, ParameterType.Text, "", readOnly: true, get: () => Name);
            AddBuiltIn(BuiltInParameter.ALL_MODEL_FAMILY_NAME, StorageType.String, ParameterType.Text, "", readOnly: true, get: () => FamilyName);
        }

        /// <summary>A copy's names are its own, not the source's at the time of copying.</summary>
        internal override void CopyStateFrom(Element source)
        {
            base.CopyStateFrom(source);
            BindTypeNames();
        }
    }
}
