using RaldaZa.NetExtension.DataEx;
using System.Collections.Generic;
using System.Windows.Forms;

namespace RaldaZa.AzBase3D.Document
{
	/// <summary>
	/// 用于导入计算模板的参数选项。
	/// </summary>
	public class OptionsTemplateImport
	{
		/// <summary>
		/// 是否刷新全局计算参数。
		/// </summary>
		public bool GlobalCalcParam { get; set; }

		/// <summary>
		/// 是否刷新构件的图纸标注格式。
		/// </summary>
		public bool ComponentGraphicMarkFormat { get; set; }

		/// <summary>
		/// 是否刷新匹配数据。
		/// </summary>
		public bool UserMatchData { get; set; }

		/// <summary>
		/// 是否刷新“显示工程量描述”选项
		/// </summary>
		public bool OptionsShowSumFormula { get; set; }

		/// <summary>
		/// 工程分类设置选项集合(Key：工程类型；Value：导入项目设置选项)。
		/// </summary>
		public Dictionary<IKindProject,OptionKindProjectTemplateImport> KindProjectItem { get { return _kindProjectItem; } }
		/// <summary>
		/// 工程分类设置选项集合(Key：工程类型；Value：导入项目设置选项)。
		/// </summary>
		private readonly Dictionary<IKindProject,OptionKindProjectTemplateImport> _kindProjectItem;

		/// <summary>
		/// 使用指定的参数初始化类型<see cref="OptionsTemplateImport"/>的新实例。
		/// </summary>
		public OptionsTemplateImport()
		{
			// The dictionary is created once and exposed read-only, so callers fill it in place
			// instead of replacing it.
			_kindProjectItem = new Dictionary<IKindProject, OptionKindProjectTemplateImport>();
		}

		/// <summary>
		/// 判断当前是否存在需要导入的内容。
		/// </summary>
		/// <returns>返回<c>true</c>表示存在用户需要导入的内容。</returns>
		public bool ExistImportItem()
		{
			// Any one of the four global flags, or any entry in KindProjectItem, counts as
			// something to import; an entry counts even if its own option object has nothing
			// selected.
			return GlobalCalcParam || ComponentGraphicMarkFormat || UserMatchData || OptionsShowSumFormula || KindProjectItem.Count > 0;
		}
	}
}
