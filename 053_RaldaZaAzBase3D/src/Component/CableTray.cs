/*
 * Models an electrical cable tray whose name encodes material, section width and height, and keeps
 * the fields in step with that name. Setting Name parses it with AzRegex.RgxCableTray into
 * material, width text and height. The Width, Height and Material setters work the other way: each
 * splices the new value into the existing name in place of the old text. Width may be a
 * plus-joined sum, written in parentheses inside the name. InitComponentProperty restores the
 * fields from a property dictionary without touching the name.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Text.RegularExpressions;
using RaldaZa.NetExtension;

namespace RaldaZa.AzBase3D.Component
{
    /// <summary>
    /// 此类为电气工程 桥架构件
    /// </summary>
    public class CableTray : LineComponent
    {
        /// <summary>
        /// These defaults match the constructor name CT200*100, because the setters below search
        /// the name for these exact texts.
        /// </summary>
        private double _height = 100;
        private string _width = "200";
        private string _material = "CT";
        private string _supportType = "悬吊式";

        /// <summary>
        /// 构造函数
        /// </summary>
        public CableTray() : base(AzComponentType.桥架)
        {
            base.Name = "CT200*100";
        }

        /// <summary>
        /// 与构件关联的名称标识文本
        /// </summary>
        [Category("通用设置")]
        [Description("与构件关联的名称标识文本")]
        [DisplayName("构件名称")]
        public override string Name
        {
            get { return base.Name; }
            set
            {
                value = value.Trim();
                if (string.IsNullOrEmpty(value))
                {
                    throw new Exception("桥架名称文本值不能为空！");
                }
                // Groups A, B and C give the material, width text and height. Every check runs
                // before any field is written, so a rejected name leaves the object unchanged.
                Match match = AzRegex.RgxCableTray.Match(value);
                if (match.Success)
                {
                    // The width text may look like (150+100.1). CalcSimpleStrValue1 turns it into
                    // a number, rounded to 3 places, which is used only for the positivity check;
                    // the stored width keeps the text.
                    double dTmp = Math.Round(StringOperate.CalcSimpleStrValue1(match.Groups["B"].Value), 3);
                    if (dTmp <= 0)
                    {
                        throw new Exception("桥架截面宽度值必须为大于0的数值！");
                    }
                    double dTmp2 = Math.Round(double.Parse(match.Groups["C"].Value), 3);
                    if (dTmp2 <= 0)
                    {
                        throw new Exception("桥架截面高度值必须为大于0的数值！");
                    }
                    _material = match.Groups["A"].Value;
                    // Parentheses are stripped, so _width holds e.g. 150+100.1; the Width setter
                    // adds them back when it searches the name.
                    _width = match.Groups["B"].Value.Trim(new[] { '(', ')' });
                    _height = dTmp2;
                    base.Name = value;
                    // Support type is read back from the stored name. A name with 悬吊 gives 悬吊, a
                    // name with 托臂 gives 托臂, and any other name keeps the previous value.
                    if (this.Name.Contains("悬吊")) this._supportType = "悬吊";
                    else if (this.Name.Contains("托臂")) this._supportType = "托臂";
                }
                else
                {
                    throw new Exception("无法从桥架名称中识别桥架材质、截面尺寸信息，桥架名称格式如：CT200*200、CT(150+100.1)*200.225、MR-100*100，尺寸小数位不得超过3位！");
                }
            }
        }

        /// <summary>
        /// 指示构件所属的系统类型
        /// </summary>
        [Category("通用设置")]
        [Description("指示构件所属的系统类型")]
        [DisplayName("系统类型")]
        public override AzSystemType SystemType
        {
            get
            {
                return base.SystemType;
            }
            set
            {
                // Systems outside the electrical speciality are ignored without an error, and the
                // previous system type stays.
                if (ComponentMethod.GetSpecialityCategoryBySystem(value) ==
                    AzSpecialityCategory.电气工程)
                {
                    base.SystemType = value;
                }
            }
        }

        /// <summary>
        /// 桥架截面宽度值
        /// </summary>
        [Category("尺寸")]
        [Description("桥架截面宽度值,支持格式:300、200+100,单位:mm")]
        [DisplayName("宽度(mm)")]
        public string Width
        {
            get { return _width; }
            set
            {
                value = value.Trim();
                if (string.IsNullOrEmpty(value))
                {
                    throw new Exception("桥架宽度值不能为空！");
                }
                // Accepts one number, or several joined by +, each with at most 3 decimals, such
                // as 300 or 200+100.25. Only the text is checked here.
                if (Regex.IsMatch(value, @"^\d+(\.\d{1,3})?(\+\d+(\.\d{1,3})?)*$"))
                {
                    // A compound old width sits in the name inside parentheses, so it is wrapped
                    // before searching: 150+100 is searched as (150+100).
                    var strOld = _width;
                    if (!strOld.IsNumeric())
                    {
                        strOld = "(" + strOld + ")";
                    }
                    // The first occurrence is replaced. The old text must be present in the name,
                    // otherwise IndexOf yields -1 and Substring throws.
                    int nIndex = base.Name.IndexOf(strOld);
                    // Example: CT(150+100)*200 set to 300 becomes CT300*200, and set to 200+50
                    // becomes CT(200+50)*200.
                    if (value.IsNumeric())
                    {
                        base.Name = base.Name.Substring(0, nIndex) + value + base.Name.Substring(nIndex + strOld.Length);
                    }
                    else
                    {
                        base.Name = base.Name.Substring(0, nIndex) + "(" + value + ")" + base.Name.Substring(nIndex + strOld.Length);
                    }
                    _width = value;
                }
                else
                {
                    throw new Exception("桥架宽度值输入不合法，加隔板桥架宽度尺寸格式为：300+100.21，带小数位不得超过3位！");
                }
            }
        }

        /// <summary>
        /// 桥架截面高度值
        /// </summary>
        [Category("尺寸")]
        [Description("桥架截面高度值,单位:mm")]
        [DisplayName("高度(mm)")]
        public double Height
        {
            get { return _height; }
            set
            {
                value = Math.Round(value, 3);
                if (value > 0)
                {
                    // The search runs from the end because the height follows the width. For
                    // example, CT100*100 set to 150 becomes CT100*150, not CT150*100.
                    int nIndex = base.Name.LastIndexOf(_height.ToString());
                    base.Name = base.Name.Substring(0, nIndex) + value + base.Name.Substring(nIndex + _height.ToString().Length);
                    _height = value;
                }
                else
                {
                    throw new Exception("桥架截面高度值必须为大于0的数值！");
                }
            }
        }

        /// <summary>
        /// 桥架材质
        /// </summary>
        [Category("其它")]
        [Description("桥架材质")]
        [DisplayName("材质")]
        public string Material
        {
            get { return _material; }
            set
            {
                // The value is upper-cased, so mr becomes MR. The first occurrence of the old
                // material in the name is replaced, e.g. CT200*100 becomes MR200*100.
                value = value.Trim().ToUpper();
                if (string.IsNullOrEmpty(value))
                {
                    throw new Exception("桥架材质不能为空！");
                }
                int nIndex = base.Name.IndexOf(_material);
                base.Name = base.Name.Substring(0, nIndex) + value + base.Name.Substring(nIndex + _material.Length);
                _material = value;
            }
        }

        /// <summary>
        /// 指示桥架支吊架的类型，一般为悬吊式、托臂
        /// </summary>
        [Category("其它")]
        [DisplayName("支吊架类型")]
        [Description("指示桥架支吊架的类型，一般为悬吊式、托臂")]
        public string SupportType
        {
            get { return _supportType; }
            set { _supportType = value.Trim(); }
        }

        /// <summary>
        /// 按构件对象之间的自然顺序返回一个整数
        /// </summary>
        /// <param name="other">要比较的构件对象</param>
        /// <returns></returns>
        public override int CompareTo(AzComponent other)
        {
            // Sorts by material, then numeric width, then height, then full name. The cast assumes
            // that an equal ComponentType means the other object is a CableTray.
            if (this.ComponentType == other.ComponentType)
            {
                var otherCast = (CableTray)other;
                int iTmp = _material.CompareTo(otherCast._material);
                if (iTmp == 0) iTmp = this.GetWidth().CompareTo(otherCast.GetWidth());
                else return iTmp;
                if (iTmp == 0) iTmp = _height.CompareTo(otherCast._height);
                else return iTmp;
                if (iTmp == 0) iTmp = this.Name.CompareTo(other.Name);
                return iTmp;
            }
            else
            {
                return base.CompareTo(other);
            }
        }

        /// <summary>
        /// 提取构件属性至字典对象
        /// </summary>
        /// <returns>返回构件属性字典对象</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            // These keys are the ones InitComponentProperty reads back.
            Dictionary<string, string> dicTmp = base.GetComponentProperty();
            dicTmp.Add("材质", this.Material);
            dicTmp.Add("宽度(mm)", this.Width.ToString());
            dicTmp.Add("高度(mm)", this.Height.ToString());
            dicTmp.Add("支吊架类型", this.SupportType);
            return dicTmp;
        }

        /// <summary>
        /// 通过桥架截面宽度字符串值计算最终值
        /// </summary>
        /// <returns>返回桥架截面宽度文本表达式值</returns>
        public ushort GetWidth()
        {
            // Converts the CalcSimpleStrValue1 result for the width text to ushort, rounding to
            // the nearest integer. Convert throws OverflowException for results outside the ushort
            // range.
            return Convert.ToUInt16(_width.CalcSimpleStrValue1());
        }

        /// <summary>
        /// 通过构件属性字典对构件属性进行初始化
        /// </summary>
        /// <param name="dicProperty">构件属性字典对象</param>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            // Fields are written directly, skipping validation and name rewriting, so the
            // dictionary values must already agree with Name. If the height does not parse,
            // TryParse leaves it at 0.
            base.InitComponentProperty(dicProperty);
            string sTmp;
            if (dicProperty.TryGetValue("材质", out sTmp))
            {
                _material = sTmp;
            }
            if (dicProperty.TryGetValue("宽度(mm)", out sTmp))
            {
                _width = sTmp;
            }
            if (dicProperty.TryGetValue("高度(mm)", out sTmp))
            {
                double.TryParse(sTmp, out this._height);
            }
            if (dicProperty.TryGetValue("支吊架类型", out sTmp))
            {
                _supportType = sTmp;
            }
        }

        /// <summary>
        /// 验证名称是否有效
        /// </summary>
        /// <param name="newName">构件要验证的名称值</param>
        /// <returns></returns>
        public override bool VerifyName(string newName)
        {
            // Only the pattern is tested; the Name setter's positive width and height checks are
            // not applied here.
            return AzRegex.RgxCableTray.IsMatch(newName);
        }
    }
}
