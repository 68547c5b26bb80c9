/*
 * Wraps one BillQuotaMatch for display and editing, pairing it with at most one linked bill or
 * quota item and one condition, so one rule can show as several rows. Setting BillQuota adds,
 * replaces or removes that item's ID in the shared rule. Setting LeftOperand adds, rebuilds or
 * removes the condition there, which keeps rows in step with the rule's lists. Operator and
 * RightOperand edit the current expression object directly and need a left operand first.
 * CompareTo keeps rows of the same rule together, ordered by item and then by condition.
 */
using System;
using System.Linq;
using System.ComponentModel;
using System.Drawing;

using RaldaZa.NetExtension;
using RaldaZa.NetExtension.DataEx;
using RaldaZa.AzBase3D.Properties;

namespace RaldaZa.AzBase3D.Document
{
    /// <summary>
    /// 供界面绑定和显示的定额匹配数据封装类
    /// </summary>
    public partial class BillQuotaMatchView : IComparable<BillQuotaMatchView>
    {
        /// <summary>
        /// The shared rule this row edits. Several views may wrap the same instance, and CompareTo
        /// checks for that by reference.
        /// </summary>
        private readonly BillQuotaMatch _billQuotaMatch;

        private int _serialNum;
        private BillQuotaBase _billQuota;
        private LogicExpression _logicExpression;

        /// <summary>
        /// 关联的定额
        /// </summary>
        [Browsable(false)]
        public BillQuotaBase BillQuota
        {
            get { return _billQuota; }
            set
            {
                // Once an item is set, the row cannot switch between a bill item and a quota item.
                if (_billQuota != null && value != null && value.IsBill != _billQuota.IsBill)
                {
                    throw new Exception("清单或定额项前后类型不一致！");
                }

                if (_billQuota != null)
                {
                    // Clearing the item removes its ID from the rule. Choosing a different item
                    // swaps the ID in place, so it keeps its position in the rule's list.
                    if (value == null)
                        _billQuotaMatch.RemoveItemId(_billQuota.ID);
                    else
                    {
                        // Assigning an equal item changes nothing.
                        if (_billQuota.Equals(value))
                        {
                            return;
                        }

                        _billQuotaMatch.ReplaceItemId(_billQuota.ID, value.ID);
                    }
                }
                else if (value != null)
                {
                    // A quota item may be linked to a rule only once. For a bill item, an ID that
                    // is already linked is left as is, because AddItemId ignores duplicates.
                    if (!value.IsBill && _billQuotaMatch.ItemIds.Contains(value.ID)) throw new Exception(string.Format("同一匹配项已关联定额“{0}”！", value.ToString()));

                    _billQuotaMatch.AddItemId(value.ID);
                }

                _billQuota = value;
            }
        }

        /// <summary>
        /// 定额匹配项对象
        /// </summary>
        [Browsable(false)]
        public BillQuotaMatch BillQuotaMatch
        {
            get { return _billQuotaMatch; }
        }

        /// <summary>
        /// 构件类型
        /// </summary>
        [DisplayName("构件类型")]
        public AzComponentType ComponentType
        {
            get { return _billQuotaMatch.ComponentType; }
        }

        /// <summary>
        /// 定额编号
        /// </summary>
        public string ItemCode
        {
            get { return _billQuota == null ? "" : _billQuota.ItemCode; }
        }

        /// <summary>
        /// 定额名称
        /// </summary>
        public string ItemName
        {
            get { return _billQuota == null ? "" : _billQuota.ItemName; }
        }

        /// <summary>
        /// 匹配关键词
        /// </summary>
        /// <remarks>“;”分隔</remarks>
        [DisplayName("关键字")]
        public string Keyword
        {
            get { return _billQuotaMatch.Keyword; }
            set { _billQuotaMatch.Keyword = value; }
        }

        /// <summary>
        /// 定额匹配条件表达式
        /// </summary>
        [Browsable(false)]
        public LogicExpression LogicExpression
        {
            get { return _logicExpression; }
        }

        /// <summary>
        /// 定额匹配条件左操作数
        /// </summary>
        [DisplayName("左操作数")]
        public string LeftOperand
        {
            get { return _logicExpression == null ? "" : _logicExpression.LeftOperand; }
            set
            {
                // A blank left operand removes this row's condition from the rule.
                if (string.IsNullOrWhiteSpace(value))
                {
                    if (_logicExpression != null)
                    {
                        _billQuotaMatch.RemoveCondition(_logicExpression);
                        _logicExpression = null;
                    }
                    return;
                }

                value = value.Trim();

                LogicOperatorType operatorType;
                // Defaults for a new condition on this operand, used when the current operator or
                // right operand cannot be kept.
                string rightOperand = GetRightOperandDefaultValue(value, out operatorType).ToString();

                string errMsg;
                if (!ComponentMethod.ValidatePropertyExpression(ComponentType, value, out errMsg))
                {
                    throw new Exception(errMsg);
                }

                // With no condition yet, one is added using the defaults. Otherwise the new
                // operand is tried, in order, with the current operator and right operand, then an
                // equal operator, then the default right operand, and finally both defaults.
                // Passing the current expression as caller keeps it from conflicting with itself.
                if (_logicExpression == null)
                {
                    _logicExpression = _billQuotaMatch.AddCondition(value, operatorType, rightOperand);
                }
                else if (_billQuotaMatch.ValidateCondition(_logicExpression, value, _logicExpression.OperatorType, _logicExpression.RightOperand, out errMsg))
                {
                    //新的左操作数满足当前运算符和右操作数
                    _logicExpression.LeftOperand = value;
                }
                else if (_billQuotaMatch.ValidateCondition(_logicExpression, value, LogicOperatorType.Equal, _logicExpression.RightOperand, out errMsg))
                {
                    //将运算符调整为“等于”
                    _billQuotaMatch.RemoveCondition(_logicExpression);
                    // The argument is read before the assignment, so it is still the removed
                    // expression's right operand.
                    _logicExpression = _billQuotaMatch.AddCondition(value, LogicOperatorType.Equal, _logicExpression.RightOperand);
                }
                else if (_billQuotaMatch.ValidateCondition(_logicExpression, value, _logicExpression.OperatorType, rightOperand, out errMsg))
                {
                    //将右操作数调整为默认值
                    _billQuotaMatch.RemoveCondition(_logicExpression);
                    _logicExpression = _billQuotaMatch.AddCondition(value, _logicExpression.OperatorType, rightOperand);
                }
                else
                {
                    //将右操作数和运算符都调整为默认值
                    _billQuotaMatch.RemoveCondition(_logicExpression);
                    _logicExpression = _billQuotaMatch.AddCondition(value, operatorType, rightOperand);
                }
            }
        }

        /// <summary>
        /// 定额匹配条件运算符
        /// </summary>
        [DisplayName("运算符")]
        public LogicOperatorType Operator
        {
            // Without a condition, the default enum value is shown.
            get { return _logicExpression == null ? default(LogicOperatorType) : LogicExpression.OperatorType; }
            set
            {
                // The operator can only be set on an existing condition.
                if (_logicExpression == null) throw new Exception("请先定义条件表达式的左操作数！");

                _logicExpression.OperatorType = value;
            }
        }

        /// <summary>
        /// 定额匹配条件右操作数
        /// </summary>
        [DisplayName("右操作数")]
        public string RightOperand
        {
            get { return LogicExpression == null ? "" : LogicExpression.RightOperand; }
            set
            {
                if (string.IsNullOrWhiteSpace(value))
                {
                    if (_logicExpression == null)
                    {
                        return;
                    }

                    // A blank value clears the right operand, and then the assignment below stores
                    // the given blank value itself.
                    _logicExpression.RightOperand = "";
                }

                if (LogicExpression == null) throw new Exception("请先定义条件表达式的左操作数！");

                _logicExpression.RightOperand = value;
            }
        }

        /// <summary>
        /// 序号
        /// </summary>
        [DisplayName("序号")]
        public int SerialNum
        {
            get { return _serialNum; }
            internal set
            {
                // Serial numbers start at 1; zero or negative values throw.
                if (value > 0) _serialNum = value;
                else throw new Exception("序号必须为大于0的整数值！");
            }
        }

        /// <summary>
        /// 移除条件按钮图片
        /// </summary>
        public Bitmap DeleteImage
        {
            get { return Resources.Delete; }
        }

        /// <summary>
        /// 构造当前对象
        /// </summary>
        /// <param name="billQuotaMatch">定额匹配项对象</param>
        /// <param name="billQuota">关联的定额</param>
        /// <param name="condition">匹配项表达式（可为空）</param>
        public BillQuotaMatchView(BillQuotaMatch billQuotaMatch, BillQuotaBase billQuota, LogicExpression condition)
        {
            if (billQuotaMatch == null) throw new Exception("构造函数参数“billQuotaMatch”不能为null！");

            _billQuota = billQuota;
            _logicExpression = condition;
            _billQuotaMatch = billQuotaMatch;
        }

        #region IComparable<BillQuotaMatchView> 成员
        /// <summary>
        /// 用来比较定额匹配数据
        /// </summary>
        /// <param name="other">目标比较数据</param>
        /// <returns>小于 0 当前对象小于other；等于 0 当前对象等于other；大于 0 当前对象大于other。</returns>
        public int CompareTo(BillQuotaMatchView other)
        {
            int result = 0;

            // Rows of different rules follow the rules' order. When those rules compare equal,
            // their hash codes decide the order.
            if (_billQuotaMatch != other._billQuotaMatch)
            {
                result = _billQuotaMatch.CompareTo(other._billQuotaMatch);
                if (result == 0)
                {
                    return _billQuotaMatch.GetHashCode().CompareTo(other._billQuotaMatch.GetHashCode());
                }
            }
            else
            {
                // For rows of the same rule, a row with an item comes before one without, and
                // items are ordered by code. Next, a row without a condition comes before one
                // with, and two conditions are compared directly.
                if (this._billQuota != null && other._billQuota != null) result = this._billQuota.ItemCode.CompareTo(other._billQuota.ItemCode);
                else if (this._billQuota != null) result = -1;
                else if (other._billQuota != null) result = 1;

                if (result != 0)
                {
                    return result;
                }

                if (_logicExpression != null && other._logicExpression != null) result = _logicExpression.CompareTo(other._logicExpression);
                else if (_logicExpression != null) result = 1;
                else if (other._logicExpression != null) result = -1;
            }


            return result;
        }
        #endregion

        #region override
        /// <summary>
        /// 返回该定额匹配项的字符串表示
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            string billQuotaCode = _billQuota == null ? "" : _billQuota.ToString();
            string condition = _logicExpression == null ? "" : _logicExpression.ToString();

            // Shown as "[item,condition]", with either part empty when unset.
            return string.Format("[{0},{1}]", billQuotaCode, condition);
        }
        #endregion
    }
}
