// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// The host's language, which names the categories: a host made with Chinese_Simplified names the categories the
// program looks up by name (068's 名称标记 groups and tags a view's elements by them; 068's dimensions skip 视图) the way
// a Chinese host shows them; any other host, or a category without such a name here, keeps its built-in name. The
// language is that of the host whose document was opened last (a process plays one host at a time).
using System.Collections.Generic;

namespace Autodesk.Revit.ApplicationServices
{
    public enum LanguageType { English_USA, Chinese_Simplified }

    public partial class Application
    {
        /// <summary>A host playing the version, in the language.</summary>
        public Application(string versionNumber, LanguageType language) : this(versionNumber) { Language = language; }

        public LanguageType Language { get; } = LanguageType.English_USA;

        /// <summary>The language of the host whose document was opened last.</summary>
        internal static LanguageType HostLanguage { get { lock (Open) return Open.Count == 0 ? LanguageType.English_USA : Open[Open.Count - 1].Application.Language; } }
    }
}

namespace Autodesk.Revit.DB
{
    public partial class Category
    {
        private string _builtInName;

        private static readonly Dictionary<BuiltInCategory, string> Chinese = new Dictionary<BuiltInCategory, string>
        {
            { BuiltInCategory.OST_StructuralFoundation, "结构基础" }, { BuiltInCategory.OST_Walls, "墙" },
            { BuiltInCategory.OST_StructuralColumns, "结构柱" }, { BuiltInCategory.OST_GenericModel, "常规模型" },
            { BuiltInCategory.OST_Floors, "楼板" }, { BuiltInCategory.OST_Ceilings, "天花板" }, { BuiltInCategory.OST_Roofs, "屋顶" },
            { BuiltInCategory.OST_Stairs, "楼梯" }, { BuiltInCategory.OST_StructuralFraming, "结构框架" },
            { BuiltInCategory.OST_StructConnections, "结构连接" }, { BuiltInCategory.OST_Rebar, "结构钢筋" },
            { BuiltInCategory.OST_Views, "视图" }, { BuiltInCategory.OST_Grids, "轴网" }, { BuiltInCategory.OST_CLines, "参照平面" },
            { BuiltInCategory.OST_Dimensions, "尺寸标注" },
        };

        /// <summary>The name the running host shows.</summary>
        private string HostName() =>
            ApplicationServices.Application.HostLanguage == ApplicationServices.LanguageType.Chinese_Simplified
            && Chinese.TryGetValue(BuiltIn, out var name) ? name : _builtInName;
    }
}
