/*
 * Holds a set of component conditions for a quantity summary, together with a display-name format.
 * Conditions are added through AddCondition until ID is first read; ID hashes the format and the
 * ToString text, then caches the result, after which adding throws. GetDisplayName, GetSystemType
 * and GetComputationalItem read values from the conditions. ToString sorts the underlying list in
 * place, which also reorders ConditionItem.
 */
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.DataEx;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Text.RegularExpressions;

namespace RaldaZa.AzBase3D.Document
{
	/// <summary>
	/// 工程量汇总匹配条件。
	/// </summary>
	public class SumConditionMatch
	{
		/// <summary>
		/// 节点数据存储成员。
		/// </summary>
		private readonly List<LogicExpression> lisCondition = new List<LogicExpression>();

		private int _id;
		/// <summary>
		/// 获取当前工程量汇总规则的唯一标识。
		/// </summary>
		public int ID
		{
			get
			{
				// 0 means not yet computed; otherwise the value is built once and then reused.
				if (_id == 0)
					_id = StringOperate.GetBKDRHash("名称格式：" + _displayNameFormat + "\r\n" + this.ToString());
				return _id;
			}
		}

		/// <summary>
		/// 构件名称的替换表达式(例如“$1”、“$ZXCC$”、“DN$GGCC$”等)。
		/// </summary>
		private readonly string _displayNameFormat = "";

		/// <summary>
		/// 获取当前用于判断构件数据的条件。
		/// </summary>
		public ReadOnlyCollection<LogicExpression> ConditionItem { get { return _conditionItem; } }

		/// <summary>
		/// <see cref="ComponentType"/>属性存储的成员。
		/// </summary>
		private readonly AzComponentType _componentType = AzComponentType.未定义;

		/// <summary>
		/// 当前工程量汇总所属的构件类型。
		/// </summary>
		public AzComponentType ComponentType { get { return _componentType; } }

		/// <summary>
		/// 最终在条目项中输出的工程量描述格式。
		/// </summary>
		public string DisplayNameFormat { get { return _displayNameFormat; } }

		/// <summary>
		/// 使用指定的参数初始化类型<see cref="SumConditionMatch"/>的新实例。
		/// </summary>
		public SumConditionMatch(AzComponentType componentType, string displayNameFormat)
		{
			_componentType = componentType;
			// A null format throws here; empty text means no format.
			_displayNameFormat = displayNameFormat.Trim();
			// ConditionItem is a live read-only view of lisCondition, so later additions and the
			// sort in ToString show through it.
			_conditionItem = new ReadOnlyCollection<LogicExpression>(lisCondition);
		}

		/// <summary>
		/// 添加一个判断构件属性的条件。
		/// </summary>
		/// <param name="coditionData">判断构件属性的条件。</param>
		public void AddCondition(LogicExpression coditionData)
		{
			// New conditions would make a cached ID stale, so adding is refused once the ID
			// exists.
			if (_id != 0) throw new Exception("对象实例的ID值已分配，不允许添加新的条件数据！");
			lisCondition.Add(coditionData);
		}

		/// <summary>
		/// <see cref="ConditionItem"/>属性存储的成员。
		/// </summary>
		private readonly ReadOnlyCollection<LogicExpression> _conditionItem;
		/// <summary>
		/// 使用条件中的["构件名称"]数据项获取对象实例的名称。
		/// </summary>
		/// <returns>对象实例的显示名称。</returns>
		public string GetDisplayName()
		{
			//没有替换格式的情况，简单输出构件名称
			if (string.IsNullOrEmpty(_displayNameFormat))
			{
				foreach (LogicExpression condition in _conditionItem)
				{
					// Without a format, the name is the right operand of the first Equal condition
					// on "[构件名称]", or "" if there is none.
					if (condition.LeftOperand == "[构件名称]" && condition.OperatorType == LogicOperatorType.Equal)
						return condition.RightOperand;
				}
				return "";
			}
			//有替换格式的情况，按格式输出
			bool isFind;
			string formatItemName = _displayNameFormat;
			MatchCollection format = AzRegex.RgxPropertyFormat.Matches(_displayNameFormat);
			//替换属性
			foreach (Match item in format)
			{
				isFind = false;
				foreach (LogicExpression condition in _conditionItem)
				{
					// Property tokens are compared with left operands, brackets included, as
					// written. The first match's right operand replaces the token whatever its
					// operator; an unmatched token is removed.
					if (condition.LeftOperand != item.Value) continue;
					isFind = true;
					formatItemName = formatItemName.Replace(item.Value, condition.RightOperand);
					break;
				}
				if (!isFind) formatItemName = formatItemName.Replace(item.Value, "");
			}
			//替换文本
			string matchPropName;
			// The second pass applies AzRegex.RgxConditionFormat to the original format. Each
			// token, stripped of its first and last character, is compared with the left operand
			// minus all square brackets.
			MatchCollection matWord = AzRegex.RgxConditionFormat.Matches(_displayNameFormat);
			foreach (Match item in matWord)
			{
				isFind = false;
				matchPropName = item.Value.Substring(1, item.Value.Length - 2);
				foreach (LogicExpression condition in _conditionItem)
				{
					string leftOperand = condition.LeftOperand.Replace("[", "").Replace("]", "");
					if (matchPropName != leftOperand) continue;
					isFind = true;
					// The token becomes the whole condition text with square brackets removed, so
					// both operator and value appear.
					formatItemName = formatItemName.Replace(item.Value, condition.ToString().Replace("[", "").Replace("]", ""));
					break;
				}
				if (!isFind) formatItemName = formatItemName.Replace(item.Value, "");
			}
			//返回构件名称
			return formatItemName;
		}

		/// <summary>
		/// 使用条件中的["系统类型"]数据项获取当前对象的系统类型。
		/// </summary>
		/// <returns><see cref="AzSystemType"/>枚举。</returns>
		public AzSystemType GetSystemType()
		{
			AzSystemType systemType;
			string keyPropName = string.Format("[{0}]", "系统类型");
			foreach (LogicExpression condition in _conditionItem)
			{
				// Takes the first Equal condition on "[系统类型]" whose text parses as an AzSystemType
				// name or number. Conditions that fail to parse are skipped, and 未定义 is the
				// fallback.
				if (condition.OperatorType != LogicOperatorType.Equal || condition.LeftOperand != keyPropName) continue;
				if (Enum.TryParse(condition.RightOperand, out systemType)) return systemType;
			}
			return AzSystemType.未定义;
		}

		/// <summary>
		/// 获取当前对象要计算的项目类型。
		/// </summary>
		/// <returns><see cref="ComputationalItemType"/>枚举。</returns>
		public ComputationalItemType GetComputationalItem()
		{
			ComputationalItemType itemType;
			string keyPropName = string.Format("[{0}]", "计算项目");
			foreach (LogicExpression condition in _conditionItem)
			{
				if (condition.OperatorType != LogicOperatorType.Equal || condition.LeftOperand != keyPropName) continue;
				// Same lookup for "[计算项目]", falling back to 未知.
				if (Enum.TryParse(condition.RightOperand, out itemType)) return itemType;
			}
			return ComputationalItemType.未知;
		}

		/// <summary>
		/// 返回对象的描述文本表达式(用于生成<see cref="RaldaZa.AzBase3D.Document.SumConditionMatch.ID"/>属性值)。
		/// </summary>
		/// <returns>对象的文本表达式。</returns>
		public override string ToString()
		{
			int idx = 1;
			string exp = "";
			// Sorting in place makes the text independent of the order in which conditions were
			// added, so equal condition sets yield the same ID; it also reorders ConditionItem.
			lisCondition.Sort();
			foreach (LogicExpression item in lisCondition)
			{
				// Two conditions give "1、a\r\n2、b" once Trim removes the leading line break.
				exp += "\r\n" + idx.ToString() + "、" + item.ToString();
				idx++;
			}
			// With no conditions, exp stays empty and an empty text is returned.
			return exp.Trim();
		}
	}
}
