/*
 * A formula-based conversion parameter that adds a data name, format type and code name to
 * CalcFormulaParam. Calculate substitutes numeric component properties for the formula's symbols,
 * then the quantity for L and S, and passes the text to StringOperate.CalcSimpleStrValue3. The
 * expanded text and its result are returned together. ReadXmlNode and WriteXmlNode add the
 * DataName and FormatType attributes around the base class's XML, while CopyFrom and DeepClone
 * copy the formula and its symbols.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.Component;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.DataEx;

namespace RaldaZa.AzBase3D.CalcParameter
{
    /// <summary>
    /// 转换参数对象
    /// </summary>
    public class ConvertFormula : RaldaZa.AzBase3D.BaseData.CalcFormulaParam, IConvertParam
    {
        /// <summary>
        /// 定额代码名
        /// </summary>
        public string CodeName
        {
            get { return _condeName; }
            set
            {
                _condeName = value.Trim();
            }
        }

        /// <summary>
        /// 参数名
        /// </summary>
        public string DataName
        {
            get { return _dataName; }
        }

        /// <summary>
        /// 类型名
        /// </summary>
        public string FormatType
        {
            get { return _formatType; }
        }

        /// <summary>
        /// 定额代码字符
        /// </summary>
        private string _condeName = "";

        /// <summary>
        /// 参数名
        /// </summary>
        private string _dataName = "";

        /// <summary>
        /// 类型名
        /// </summary>
        private string _formatType = "";

        /// <summary>
        /// 初始化数据对象
        /// </summary>
        /// <param name="dataName">数据名</param>
        /// <param name="formatType">格式类型</param>
        public ConvertFormula(string dataName, string formatType)
            : base(null, "")
        { 
            // dataName is stored trimmed; formatType is stored exactly as given once it passes the
            // whitespace check.
            if (string.IsNullOrWhiteSpace(dataName))
                throw new Exception("构造函数参数“dataName”不能为空！");
            _dataName = dataName.Trim();

            if (string.IsNullOrWhiteSpace(formatType))
                throw new Exception("构造函数参数“formatType”不能为空！");
            _formatType = formatType;
        }

        /// <summary>
        /// 计算构件工料(不存储中间数据)
        /// </summary>
        /// <param name="componentObj">定额子目</param>
        /// <returns>key为计算表达式，value为计算出来的结果</returns>
        public KeyValuePairEx<string, double> Calculate(AzComponent componentObj, double quantity)
        {
            try
            {
                double tempValue = 0;

                // Property values are looked up by each symbol's Description, so a symbol applies
                // only when the component exposes a property of that name.
                Dictionary<string, string> propertyList = componentObj.GetComponentProperty();
                // The formula is upper-cased so that the L and S placeholders and the symbol names
                // match case-insensitively. The symbols are replaced first, so an L or S inside a
                // symbol name is left to that symbol.
                string calcFormula = Formula.ToUpper();

                foreach (MathSymbol symbol in SymbolItem)
                {
                    string component;
                    // A symbol with no matching property stays in the formula as text.
                    if (!propertyList.TryGetValue(symbol.Description, out component))
                        continue;

                    // A matching property that is not numeric makes the whole calculation return
                    // null.
                    if (!double.TryParse(component, out tempValue))
                        return null;
                    // The value times the symbol's Factor, rounded to three places, replaces every
                    // occurrence of the symbol name. Example: formula "d*L", symbol d with Factor
                    // 0.001 and property value "50" give "0.05*L", and quantity 12 then gives
                    // "0.05*12【长】".
                    calcFormula = calcFormula.Replace(symbol.Name.ToUpper(), Math.Round(tempValue * symbol.Factor, 3).ToString());
                }

                calcFormula = calcFormula.Replace("L", quantity.ToString() + "【长】");
                calcFormula = calcFormula.Replace("S", quantity.ToString() + "【面积】");

                // The evaluator fills tempValue on success; if it reports failure, the result is
                // null.
                if (StringOperate.CalcSimpleStrValue3(calcFormula, ref tempValue))
                    return new KeyValuePairEx<string, double>(calcFormula, tempValue);
                return null;
            }
            catch (Exception)
            {
                // Any exception during lookup, parsing or evaluation becomes a null result.
                return null;
            }
        }

        public void Clear()
        {
            // Removes the symbols and empties the formula; the three name fields are kept.
            SetSymbols(null);
            Formula = "";
        }

        public bool CopyFrom(ICalcParam otherCalcParam)
        {
            // Accepts ConvertFormula or any subclass; other parameter types return false and leave
            // this object unchanged.
            if (otherCalcParam is ConvertFormula)
            {
                int i = 0;
                ConvertFormula param = (ConvertFormula)otherCalcParam;

                // New MathSymbol objects are built, so the copy shares no symbol instances with
                // the source; only symbols and formula are copied, and the name fields stay as
                // they are.
                MathSymbol[] symbolArray = new MathSymbol[param.SymbolItem.Count];
                foreach (MathSymbol symbol in param.SymbolItem)
                {
                    MathSymbol newSymbol = new MathSymbol(symbol.Name, symbol.Factor);
                    newSymbol.Description = symbol.Description;
                    symbolArray[i] = newSymbol;
                    i++;
                }
                SetSymbols(symbolArray);

                Formula = param.Formula;
                return true;
            }
            else
            {
                return false;
            }
        }

        public override void ReadXmlNode(XmlElement nodeXml)
        {
            // DataName falls back to the element name, and FormatType to the 参数类型 attribute, which
            // is empty when absent; the base class then reads the rest.
            if (nodeXml.HasAttribute("DataName"))
                _dataName = nodeXml.GetAttribute("DataName");
            else
                _dataName = nodeXml.Name;

            if (nodeXml.HasAttribute("FormatType"))
                _formatType = nodeXml.GetAttribute("FormatType");
            else
                _formatType = nodeXml.GetAttribute("参数类型");

            base.ReadXmlNode(nodeXml);
        }

        public override string ToString()
        {
            return "[("+ _dataName+ ","+_formatType+"):" + Formula+ "]"; ;
        }

        public override XmlElement WriteXmlNode(XmlElement nodeParent, string nodeName = "Parameter")
        {
            XmlElement nodeXml = base.WriteXmlNode(nodeParent, nodeName);

            // Both attributes are inserted before the first existing one, FormatType first, so the
            // final attribute order starts with DataName, then FormatType.
            XmlAttribute attriFormatType = nodeParent.OwnerDocument.CreateAttribute("FormatType");
            attriFormatType.Value = FormatType;
            nodeXml.Attributes.InsertBefore(attriFormatType, nodeXml.Attributes[0]);

            XmlAttribute attriDataName = nodeParent.OwnerDocument.CreateAttribute("DataName");
            attriDataName.Value = DataName;
            nodeXml.Attributes.InsertBefore(attriDataName, nodeXml.Attributes[0]);

            return nodeXml;
        }

        public ICalcParam DeepClone()
        {
            // The names are passed through the constructor, and CopyFrom adds the formula and
            // symbols.
            ConvertFormula param = new ConvertFormula(_dataName, _formatType);
            param.CopyFrom(this);
            return param;
        }
    }
}
