// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 015's 集水井/自动底板装饰 and 068's 柱墙平面图 need of the host: a host made with Chinese_Simplified shows the
// built-in parameters these jobs look up by name under their Chinese names (参照标高, 底部偏移, 始端延伸), the way it
// names categories (Categories.HostLanguage.cs); a wall keeps a start extension; a floor type's thickness is its layers'.
using System.Collections.Generic;

namespace Autodesk.Revit.DB
{
    public abstract partial class Definition
    {
        private string _name;

        private static readonly Dictionary<BuiltInParameter, string> Chinese = new Dictionary<BuiltInParameter, string>
        {
            { BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM, "参照标高" }, { BuiltInParameter.WALL_BASE_OFFSET, "底部偏移" },
            { BuiltInParameter.START_EXTENSION, "始端延伸" },
            { BuiltInParameter.SHEET_ISSUE_DATE, "图纸发布日期" },   // 055
        };

        /// <summary>The name the running host shows (called from Name).</summary>
        private string HostName() =>
            this is InternalDefinition d && ApplicationServices.Application.HostLanguage == ApplicationServices.LanguageType.Chinese_Simplified
            && Chinese.TryGetValue(d.BuiltInParameter, out var name) ? name : _name;
    }

    public partial class Wall
    {
        /// <summary>How far the wall reaches past its start (called from BindParameters).</summary>
        internal void BindExtensionParameter() =>
            AddBuiltIn(BuiltInParameter.START_EXTENSION, StorageType.Double, ParameterType.Length, 0.0);
    }

    public partial class FloorType
    {
        /// <summary>The type's thickness: its layers' total width (read only; called from BindParameters).</summary>
        internal void BindThicknessParameter() =>
            AddBuiltIn(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM, StorageType.Double, ParameterType.Length, 0.0, true,
                () => GetCompoundStructure()?.GetWidth() ?? 0.0);
    }
}
