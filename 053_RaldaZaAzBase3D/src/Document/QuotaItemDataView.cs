/*
 * Wraps one QuotaItemData for display. It holds its own copies of the name replace format and name
 * regex, which start from the data's values and are validated by the data object when changed.
 * FormattedItemName applies the pair to the item name and bolds each replaced part.
 */
using System;
using System.Text.RegularExpressions;

namespace RaldaZa.AzBase3D.Document
{
    /// <summary>
    /// 供界面绑定和显示的定额项数据封装类
    /// </summary>
    public class QuotaItemDataView
    {
        private string _replaceFormat;
        private string _regexItemName;

        private readonly QuotaItemData _quotaItemData;

        /// <summary>
        /// 定额编号
        /// </summary>
        public string ItemCode
        {
            get { return _quotaItemData.ItemCode; }
        }

        /// <summary>
        /// 定额名称
        /// </summary>
        public string ItemName
        {
            get { return _quotaItemData.ItemName; }
        }

        /// <summary>
        /// 格式化后的定额名称
        /// </summary>
        public string FormattedItemName
        {
            get
            {
                // Returns null unless both a pattern and a format are set. Each regex match in
                // ItemName is replaced by the format wrapped in <b> tags; for example, pattern
                // "C(\d+)" and format "C$1" turn "C20混凝土" into "<b>C20</b>混凝土".
                if (_replaceFormat != null && _regexItemName != null)
                {
                    return Regex.Replace(this.ItemName, _regexItemName, string.Format("<b>{0}</b>", _replaceFormat));
                }
                else
                {
                    return null;
                }
            }
        }

        /// <summary>
        /// 定额单位
        /// </summary>
        public string Unit
        {
            get { return _quotaItemData.Unit; }
        }

        /// <summary>
        /// 定额数据
        /// </summary>
        public QuotaItemData QuotaItemData
        {
            get { return _quotaItemData; }
        }

        /// <summary>
        /// 定额项名称替换格式
        /// </summary>
        public string ReplaceFormat
        {
            get { return _replaceFormat; }
            set
            {
                // Only null clears the format; an empty or blank string goes to ValidReplaceFormat
                // like any other value.
                if (value == null)
                    _replaceFormat = null;
                else
                {
                    string errMsg;
                    if (_quotaItemData.ValidReplaceFormat(value, out errMsg))
                        _replaceFormat = value;
                    else
                        throw new Exception(errMsg);
                }
            }
        }

        /// <summary>
        /// 定额项名称匹配的正则表达式
        /// </summary>
        public string RegexItemName
        {
            get { return _regexItemName == null ? null : _regexItemName.ToString(); }
            set
            {
                // A blank value clears the pattern. Otherwise the trimmed text is compiled first,
                // so an invalid pattern throws from the Regex constructor before
                // ValidRegexItemName runs; the trimmed text is what gets stored.
                if (string.IsNullOrWhiteSpace(value))
                    _regexItemName = null;
                else
                {
                    string errMsg;
                    if (_quotaItemData.ValidRegexItemName(new Regex(value.Trim()), out errMsg))
                        _regexItemName = value.Trim();
                    else
                        throw new Exception(errMsg);
                }
            }
        }

        internal QuotaItemDataView(QuotaItemData itemData)
        {
            if (itemData == null) throw new Exception("构造函数参数“itemData”不能未null！");

            _quotaItemData = itemData;

            _replaceFormat = itemData.ReplaceFormat;
            // Copies the data's current format and pattern; the setters above change only these
            // copies, not the QuotaItemData.
            _regexItemName = itemData.RegexItemName == null ? null : itemData.RegexItemName.ToString();
        }
    }
}
