/*
 * Quota item whose displayed name can be rewritten for a component or for a summary condition.
 * ReplaceFormat holds the replacement text, optionally with bracketed property tokens, and
 * RegexItemName selects where in ItemName that text goes. Both setters validate before storing,
 * while SetItemFormatData and the copy constructor assign without checks. The two
 * GetFormatedItemName overloads fill tokens from component properties or from condition operands,
 * then append, prepend or substitute the result into ItemName.
 */
using System;
using RaldaZa.AzBase3D.Component;
using RaldaZa.NetExtension.DataEx;
using System.Collections.Generic;
using RaldaZa.NetExtension;
using System.Text.RegularExpressions;

namespace RaldaZa.AzBase3D.Document
{
	/// <summary>
	/// 工程量数据移花接木的清单定额数据。
	/// </summary>
	public class QuotaItemData : BillQuotaBase
	{
		/// <summary>
		/// 获取一个值，该值指示当前清单、定额是否属于清单。
		/// </summary>
		public override bool IsBill { get { return false; } }

		/// <summary>
		/// 构件名称的替换表达式(例如“$1”、“$ZXCC$”、“DN$GGCC$”等)。
		/// </summary>
		public string ReplaceFormat
		{
			get { return _replaceFormat; }
			set
			{
				// Null clears the format. Any other value, including blank text, which
				// ValidReplaceFormat accepts, is checked, and a failure throws with its message.
				if (value == null)
				{
					_replaceFormat = null;
				}
				else
				{
					string errMsg = null;
					if (!ValidReplaceFormat(value, out errMsg)) throw new Exception(errMsg);
					_replaceFormat = value;
				}
			}
		}

		/// <summary>
		/// 区域截取项目名称的正则表达式对象。
		/// </summary>
		public Regex RegexItemName
		{
			get { return _regexItemName; }
			set
			{
				if (value == null) _regexItemName = null;
				else
				{
					string errMsg = null;
					// The regex is checked against the current ItemName, so it must match that
					// name at the time it is set.
					if (!ValidRegexItemName(value, out errMsg)) throw new Exception(errMsg);
					_regexItemName = value;
				}
			}
		}

		/// <summary>
		/// 使用指定的参数初始化类型<see cref="QuotaItemData"/>的新实例。
		/// </summary>
		/// <param name="itemCode">数据项的编码。</param>
		/// <param name="itemName">数据项的名称。</param>
		/// <param name="unit">数据项的单位。</param>
		public QuotaItemData(string itemCode, string itemName, string unit)
			: base(0, itemCode, itemName, unit, "")
		{
		}

		/// <summary>
		/// 使用指定的参数初始化类型<see cref="QuotaItemData"/>的新实例。
		/// </summary>
		/// <param name="id">定额数据项的唯一继承标志。</param>
		/// <param name="itemCode">数据项的编码。</param>
		/// <param name="itemName">数据项的名称。</param>
		/// <param name="unit">数据项的单位。</param>
		/// <param name="levelId">分部分项工程规范执行依据的id。</param>
		public QuotaItemData(int id, string itemCode, string itemName, string unit, string levelId)
			: base(id, itemCode, itemName, unit, levelId)
		{
		}

		/// <summary>
		/// 表达式属性替换构件属性。
		/// </summary>
		/// <param name="componentData">构件数据。</param>
		/// <returns><see cref="System.String"/>类型，用替换后的名称。</returns>
		public string GetFormatedItemName(AzComponent componentData)
		{
			if (_regexItemName == null) return ItemName;
			if (string.IsNullOrEmpty(_replaceFormat)) return ItemName;
			// If either field is unset, the name is returned unchanged. Tokens are found with
			// AzRegex.RgxPropertyFormat, and each token loses its first and last character to give
			// the property name.
			MatchCollection format = AzRegex.RgxPropertyFormat.Matches(_replaceFormat);
			if (format.Count == 0)
			{ //4.0替换表达式
				// Without tokens the format is a plain regex replacement, so group references such
				// as "$1" pick text out of ItemName.
				return _regexItemName.Replace(ItemName, _replaceFormat);
			}
			//4.0元素属性替换
			string formatItemName = _replaceFormat;
			Dictionary<string, string> dicProperty = componentData.GetComponentProperty();
			string value = null;
			//替换
			foreach (Match item in format)
			{
				string propertyName = item.Value.Substring(1, item.Value.Length - 2);
				//构件属性不能匹配则原样输出
				bool isFind = dicProperty.TryGetValue(propertyName, out value);
				// A token with no matching component property is left as written in the result.
				if (!isFind) continue;
				//替换表达式中的属性
				formatItemName = formatItemName.Replace(item.Value, value);
			}
			//输出全部属性
			switch (_regexItemName.ToString())
			{
				// The patterns "$" and "^" add the text after or before the whole name with a
				// space: ItemName "镀锌钢管" with formatted text "DN25" and "$" gives "镀锌钢管 DN25". Any
				// other pattern replaces its matches in ItemName, and Regex.Replace still reads
				// $-sequences in the text.
				case "$":
					return ItemName + " " + formatItemName;
				case "^":
					return formatItemName + " " + ItemName;
			}
			//截取名称
			return _regexItemName.Replace(ItemName, formatItemName);
		}

		/// <summary>
		/// 表达式属性替换构件属性。
		/// </summary>
		/// <param name="sumMatchData">工程量汇总匹配条件。</param>
		/// <returns><see cref="System.String"/>类型，用替换后的名称。</returns>
		public string GetFormatedItemName(SumConditionMatch sumMatchData)
		{
			if (_regexItemName == null) return ItemName;
			if (string.IsNullOrEmpty(_replaceFormat)) return ItemName;
			MatchCollection format = AzRegex.RgxPropertyFormat.Matches(_replaceFormat);
			if (format.Count == 0)
			{ //4.0替换表达式
				return _regexItemName.Replace(ItemName, _replaceFormat);
			}
			//4.0元素属性替换
			Dictionary<string, LogicExpression> dicCondition = new Dictionary<string, LogicExpression>(sumMatchData.ConditionItem.Count);
			foreach (LogicExpression item in sumMatchData.ConditionItem)
			{
				// Only the first condition for each left operand is kept.
				if (dicCondition.ContainsKey(item.LeftOperand)) continue;
				dicCondition.Add(item.LeftOperand, item);
			}
			string formatItemName = _replaceFormat;
			//替换属性
			foreach (Match item in format)
			{
				string propertyName = item.Value.Substring(1, item.Value.Length - 2);
				//构件属性不能匹配则原样输出
				LogicExpression condition = null;
				// Unlike the component overload, a single unmatched token abandons formatting and
				// returns the plain ItemName.
				if (!dicCondition.TryGetValue(propertyName, out condition)) return ItemName;
				// Equal puts the right operand in place of the token. NoEqual and NonNumericRange
				// leave the token as written. Any other operator inserts the operator's display
				// text before the operand.
				if (condition.OperatorType == LogicOperatorType.Equal)
					formatItemName = formatItemName.Replace(item.Value, condition.RightOperand);
				else if (condition.OperatorType == LogicOperatorType.NoEqual ||
					condition.OperatorType == LogicOperatorType.NonNumericRange) continue;
				else //不等于号去除
					formatItemName = formatItemName.Replace(item.Value, 
						MathEx.GetLogicOperatorDisplayText(condition.OperatorType) + condition.RightOperand);
			}
			//输出全部属性
			switch (_regexItemName.ToString())
			{
				case "$":
					return ItemName + " " + formatItemName;
				case "^":
					return formatItemName + " " + ItemName;
			}
			//截取名称
			return _regexItemName.Replace(ItemName, formatItemName);
		}

		public override BillQuotaBase DeepClone()
		{
			// The private copy constructor copies the base data and both format fields; the Regex
			// object is shared, not rebuilt.
			return new QuotaItemData(this);
		}

		/// <summary>
		/// <see cref="ReplaceFormat"/>属性存储的成员。
		/// </summary>
		private string _replaceFormat;
		/// <summary>
		/// <see cref="RegexItemName"/>属性存储的成员。
		/// </summary>
		private Regex _regexItemName;
		/// <summary>
		/// 判断指定的用于替换项目名称的表达式是否有效。
		/// </summary>
		/// <param name="newFormat">需要替换的表达式(采用构件属性名称包围于中括号中的格式书写，
		/// 例如“$[直径]$”以及“DN[直径]”)。</param>
		/// <param name="errMsg">用于输出验证失败的描述信息。</param>
		/// <returns>返回<c>true</c>表示正则表达式合格。</returns>
		public bool ValidReplaceFormat(string newFormat, out string errMsg)
		{
			errMsg = "";
			// Blank text passes without any checks.
			if (string.IsNullOrWhiteSpace(newFormat)) return true;
			// Finds bracketed names that contain no comma or nested bracket, e.g. "[直径]" in
			// "DN[直径]"; text outside the brackets is not checked.
			MatchCollection format = Regex.Matches(newFormat, "\\[[^,\\[\\]]*\\]");
			foreach (Match item in format)
			{
				string propertyName = item.Value.Substring(1, item.Value.Length - 2);
				// Validation stops at the first name that is not a component property, and its
				// bracketed form goes into the message.
				if (!ComponentMethod.IsComponentPropertyName(propertyName))
				{
					errMsg = string.Format("替换表达式中的“{0}”不是安装构件属性！", item.Value);
					break;
				}
			}
			return errMsg.Length == 0;
		}

		/// <summary>
		/// 判断指定的用于截取项目名称的正则表达式是否能匹配<see cref="BillQuotaBase.ItemName"/>属性中包含的文本。
		/// </summary>
		/// <param name="rgxNew">需要验证的用于截取项目名称的正则表达式。</param>
		/// <param name="errMsg">用于输出验证失败的描述信息。</param>
		/// <returns>返回<c>true</c>表示正则表达式合格。</returns>
		public bool ValidRegexItemName(Regex rgxNew, out string errMsg)
		{
			errMsg = "";
			// The check runs against the current ItemName only.
			if (!rgxNew.IsMatch(ItemName))
				errMsg = string.Format("项目名称“{0}”中未找到与正则表达式“{1}”进行匹配的位置！", ItemName, rgxNew);
			return errMsg.Length == 0;
		}

		internal void SetItemFormatData(string replaceFormat, Regex rgxItemName)
		{
			// Sets both fields directly, skipping the validation that the property setters
			// perform.
			_replaceFormat = replaceFormat;
			_regexItemName = rgxItemName;
		}

		/// <summary>
		/// 使用指定的参数初始化类型<see cref="QuotaItemData"/>的实例。
		/// </summary>
		/// <param name="quotaData">被克隆的数据项。</param>
		private QuotaItemData(QuotaItemData quotaData)
			: base(quotaData)
		{
			_replaceFormat = quotaData._replaceFormat;
			_regexItemName = quotaData._regexItemName;
		}
	}
}
