using System.Collections.Generic;
using System.Windows.Forms;

namespace RaldaZa.AzBase3D.Document
{
	/// <summary>
	/// 导入工程模板数据项目选择项。
	/// </summary>
	public class OptionKindProjectTemplateImport
	{
		/// <summary>
		/// 计算参数类型的集合。
		/// </summary>
		private readonly HashSet<CalculateParameterType> _calcParamItem;

		/// <summary>
		/// 要导入的计算参数名的集合。
		/// </summary>
		public HashSet<CalculateParameterType> CalcParamItem { get { return _calcParamItem; } }

		/// <summary>
		/// 要导入的工程分组参数。
		/// </summary>
		public bool PhysicalGroupParam { get; set; }

		/// <summary>
		/// 要导入的汇总条件组。
		/// </summary>
		public bool SumCondition { get; set; }

		/// <summary>
		/// 要导入的专业系统。
		/// </summary>
		public bool SystemItem { get; set; }

		/// <summary>
		/// 使用指定的参数初始化类型<see cref="OptionKindProjectTemplateImport"/>的新实例。
		/// </summary>
		public OptionKindProjectTemplateImport()
		{
			// The set is created once and exposed only through its getter, so callers add
			// parameter types to it directly.
			_calcParamItem = new HashSet<CalculateParameterType>();
		}

		/// <summary>
		/// 判断当前是否存在需要导入的工程数据。
		/// </summary>
		/// <returns>返回<c>true</c>表示存在用户选择的导入项。</returns>
		public bool ExistImportItem()
		{
			// A non-empty CalcParamItem is enough on its own, so selecting only calculation
			// parameters still makes this kind of project importable.
			return PhysicalGroupParam || SumCondition || SystemItem || CalcParamItem.Count > 0;
		}
	}
}
