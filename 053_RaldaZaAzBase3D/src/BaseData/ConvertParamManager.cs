/*
 * Provides base types for turning a component's counted quantity into a bill entry. The two
 * abstract managers add an abstract Calculate, which returns a name and quantity pair, on top of
 * dictionary-based and list-based parameter managers. CalcFormulaParam reads and writes a formula
 * with its symbols as XML, and ConditionFormulaParam pairs a formula with a list of name/value
 * conditions.
 */
using System.Collections.Generic;
using RaldaZa.AzBase3D.Component;
using RaldaZa.NetExtension.DataEx;

namespace RaldaZa.AzBase3D.BaseData
	{
	/// <summary>计算转换参数管理者基类</summary>
	public abstract class DictionaryConvertParamManager<TKey, TValue> : DictionaryCalcParamManager<TKey, TValue>,
		IConvertParam
		{
		public DictionaryConvertParamManager(string dataName, string formatType) : base(dataName, formatType)
			{
			}

		/// <summary>
		/// 根据组件对象和统计数量，获取按公式计算的工程量和清单名称
		/// </summary>
		/// <param name="componentObj">组件对象.</param>
		/// <param name="quantity">组件的统计数量.</param>
		/// <returns>转换后的工程量</returns>
		public abstract KeyValuePairEx<string, double> Calculate(AzComponent componentObj, double quantity);

		/// <summary>
		/// Explicit interface implementation, so a call through ICalcParam reaches the dictionary
		/// base's Clear.
		/// </summary>
		void ICalcParam.Clear()
			{
			base.Clear();
			}
		}

	/// <summary>转换参数类</summary>
	public class CalcFormulaParam : MathFormula, ICalcXml
		{
		public CalcFormulaParam(MathSymbol[] symbols, string formula = "") : base(symbols, formula)
			{			
			}

		/// <summary>读取工程量计算公式。</summary>
		/// <param name="nodeXml">包含计算公式的XML节点。</param>
		public virtual void ReadXmlNode(System.Xml.XmlElement nodeXml)
			{
			// Every child element becomes one symbol, in document order, whatever its tag. This is
			// the layout WriteXmlNode produces: a Formula attribute on the node and Name, Factor
			// and Description on each child.
			var symbols = new MathSymbol[nodeXml.ChildNodes.Count];
			for(int i = 0; i <= nodeXml.ChildNodes.Count - 1; i++)
				{
				var node = (System.Xml.XmlElement) nodeXml.ChildNodes[i];
				symbols[i] = new MathSymbol(node.GetAttribute("Name"), System.Convert.ToDouble(node.GetAttribute("Factor")));
				//获取参数描述
				symbols[i].Description = node.GetAttribute("Description");
				}
			//写入参数集合
			SetSymbols(symbols);
			Formula = nodeXml.GetAttribute("Formula");
			}

		/// <summary>将参数写入XML节点。</summary>
		public virtual System.Xml.XmlElement WriteXmlNode(System.Xml.XmlElement nodeParent, string paramName = "Formula")
			{
			// Creates an element named paramName (Formula by default) under nodeParent, with one
			// Symbol child per entry of SymbolItem.
			System.Xml.XmlElement xmlWall = nodeParent.OwnerDocument.CreateElement(paramName);
			//保存计算公式
			xmlWall.SetAttribute("Formula", Formula);
			//保存计算公式参数
			foreach(MathSymbol symbol in SymbolItem)
				{
				System.Xml.XmlElement nodeSymbols = nodeParent.OwnerDocument.CreateElement("Symbol");
				nodeSymbols.SetAttribute("Name", symbol.Name);
				//保存计算公式描述
				nodeSymbols.SetAttribute("Description", symbol.Description);
				nodeSymbols.SetAttribute("Factor", symbol.Factor.ToString());
				xmlWall.AppendChild(nodeSymbols);
				}
			nodeParent.AppendChild(xmlWall);
			return xmlWall;
			}
		}

	/// <summary>计算转换参数管理者基类</summary>
	public abstract class ListConvertParamManager<T> : ListCalcParamManager<T>, IConvertParam
		{
		public ListConvertParamManager(string dataName, string formatType) : base(dataName, formatType)
			{
			}

		/// <summary>
		/// 根据组件对象和统计数量，获取按公式计算的工程量和清单名称
		/// </summary>
		/// <param name="componentObj">组件对象.</param>
		/// <param name="quantity">组件的统计数量.</param>
		/// <returns>转换后的工程量</returns>
		public abstract KeyValuePairEx<string, double> Calculate(AzComponent componentObj, double quantity);
		}

	/// <summary>带条件参数公式类</summary>
	public class ConditionFormulaParam
		{
		/// <summary>当前实例属性是否符合计算条件</summary>
		private readonly List<KeyValuePair<string, string>> _conditionItem =
			new List<KeyValuePair<string, string>>(3);

		/// <summary>当前实例的计算方法</summary>
		private string _formula = "";

		/// <summary>构造函数</summary>
		public ConditionFormulaParam()
			{			
			}
		/// <summary>
		/// 获取或设置当前实例的计算方法
		/// </summary>
		public string Formula
			{
			get
				{
				return _formula;
				}
			set
				{
				// Trims first, so whitespace-only text is rejected and the stored formula is the
				// trimmed text.
				value = value.Trim();
				if(string.IsNullOrEmpty(value))
					throw new System.Exception("计算表达式不能为空！");
				_formula = value;
				}
			}

		/// <summary>获取当前实例属性是否符合计算条件</summary>
		public List<KeyValuePair<string, string>> ConditionItem
			{
			get
				{
				// Returns the list itself, so callers add or remove conditions on it directly.
				return _conditionItem;
				}
			}

		/// <summary>返回当前对象的字符串表示。</summary>
		public override string ToString()
			{
			return _formula;
			}
		}
	}
