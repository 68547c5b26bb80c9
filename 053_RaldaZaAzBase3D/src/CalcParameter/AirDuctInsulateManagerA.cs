using System;
using System.ComponentModel;
using System.Xml;
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.Component;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.DataEx;

namespace RaldaZa.AzBase3D.CalcParameter
{
    /// <summary>
    /// 风管保温工程量计算参数管理类
    /// </summary>
    public class AirDuctInsulateManagerA : DictionaryConvertParamManager<AirDuctCrossSectionType, AirDuctInsulateDataA>
    {
        /// <summary>
        /// 构造默认的风管保温工程量计算参数管理类
        /// </summary>
        public AirDuctInsulateManagerA()
            : base("风管保温", "A")
        { }

        /// <summary>
        /// 如果不存在当前风管截面类型的计算公式参数对象,就加入指定的计算公式参数对象,否则不加入并返回 false
        /// </summary>
        /// <param name="data">计算公式参数对象</param>
        /// <returns>如果成功加入计算公式参数对象返回 true 否则返回 false</returns>
        public override bool Add(AirDuctInsulateDataA data)
        {
            // 判断要加入的计算公式参数对象是否存在

            return Add(data.CrossSectionType, data);
        }

        /// <summary>
        /// 方法重写 : 计算指定的风管构件的计算工程量
        /// </summary>
        /// <param name="componentObj">用于计算的构件对象</param>
        /// <param name="quantity">基准工程量</param>
        /// <returns>当前构件的计算工程量对象</returns>
        public override KeyValuePairEx<string, double> Calculate(AzComponent componentObj, double quantity)
        {
            //校验构件类型
            if (componentObj.ComponentType != AzComponentType.风管)
                return null;
            //获取风管构件
            var airDuct = componentObj as AirDuct;
            //获取截面类型指定的工程量计算参数对象
            var airDuctInsulateData = GetData(airDuct.CrossSectionType) ?? GetData(AirDuctCrossSectionType.通用);
            // If neither the section type nor the generic entry is configured, no quantity is
            // produced rather than a zero.
            if (null == airDuctInsulateData)
                return null;
            //获取风管构件的属性数值字典
            var componentPropertys = airDuct.GetComponentProperty();
            //计算值
            string propertyValue = "";
            //获取用于计算的公式字符串
            string formulaParam = airDuctInsulateData.Formula.ToUpper();
            // Symbol names are substituted before the letter L takes the base quantity, so an L
            // inside a symbol name is left to that symbol; a symbol whose description has no
            // matching property stays in the text and is left to the evaluator.
            foreach (var symbol in airDuctInsulateData.SymbolItem)
            {
                //尝试根据符号的描述获取相应的属性字符串,如果不能成功获取,就跳过替换符号字符
                if (!componentPropertys.TryGetValue(symbol.Description, out propertyValue))
                    continue;
                //使用获取到的属性值乘以系数后替换原来的符号字符串
                formulaParam = formulaParam.Replace(symbol.Name.ToUpper(), Math.Round(Convert.ToDouble(propertyValue) * symbol.Factor, 3).ToString());
            }
            formulaParam = formulaParam.Replace("L", quantity.ToString());
            //计算结果
            double calcResult = 0;
            //获取当前计算公式参数对象的计算公式字符串
            if (formulaParam.CalcSimpleStrValue3(ref calcResult))
                return new KeyValuePairEx<string, double>(formulaParam, calcResult);
            else
                return null;
        }

        /// <summary>
        /// 方法重写 : 当前截面类型对象集中含有指定的当前对象时,加入指定的计算公式参数对象,否则不加入并返回 false
        /// </summary>
        /// <param name="curData">要加入到指定的对象定位对象</param>
        /// <param name="newData">要加入的计算公式参数对象</param>
        /// <param name="isAfter">判断是否加入到定位对象之后</param>
        /// <returns>成功加入返回 true 失败返回 false</returns>
        public override bool Insert(AirDuctInsulateDataA curData, AirDuctInsulateDataA newData, bool isAfter = false)
        {
            return base.Insert(curData, newData.CrossSectionType, newData, isAfter);
        }

        /// <summary>
        /// 方法重写 : 从指定的Xml节点中读取对象的数据
        /// </summary>
        /// <param name="nodeXml">Xml节点</param>
        public override void ReadXmlNode(XmlElement nodeXml)
        {
            // Existing entries are cleared before loading, so the XML replaces the current set
            // instead of merging into it.
            Clear();
            base.ReadXmlNode(nodeXml);

            AirDuctCrossSectionType tempType = AirDuctCrossSectionType.通用;
            // Nodes whose CrossSection attribute is missing or not a valid section type are
            // skipped.
            foreach (XmlElement dataNode in nodeXml.ChildNodes)
            {
                //根据风管截面类型节点获取风管截面类型,如果不存在则跳出
                if (!Enum.TryParse<AirDuctCrossSectionType>(dataNode.GetAttribute("CrossSection"), out tempType))
                    continue;
                // For each section type only the first node is kept; later duplicates are ignored.
                if (Contains(tempType))
                    continue;
                //创建风管计算参数对象并读取数据
                var newData = new AirDuctInsulateDataA(tempType, null);
                // The section type comes from the attribute, and the formula data is read from the
                // same node.
                newData.ReadXmlNode(dataNode);
                Add(newData);
            }

        }

        /// <summary>
        /// 方法重写 : 如果含有当前保温公式对象则移除,否则不移除并返回 false
        /// </summary>
        /// <param name="data">要移除的保温公式对象</param>
        /// <returns>成功移除返回 true 失败返回 false</returns>
        public override bool Remove(AirDuctInsulateDataA data)
        {
            // Entries are keyed by section type, so this removes whatever entry holds that type,
            // even if it is a different object.
            return Remove(data.CrossSectionType);
        }

        /// <summary>
        /// 把数据写到指定的Xml节点中
        /// </summary>
        /// <param name="nodeParent">Xml节点</param>
        /// <param name="paramName">Xml节点名称</param>
        /// <returns>一个Xml节点对象</returns>
        public override XmlElement WriteXmlNode(XmlElement nodeParent, string paramName = "Parameter")
        {
            XmlElement formulaNode = base.WriteXmlNode(nodeParent, paramName);
            foreach (var item in this.Item)
            {
                // The CrossSection attribute is put first so that ReadXmlNode can recover the
                // dictionary key.
                var temp = item.WriteXmlNode(formulaNode, "Insulate");
                XmlAttribute attInsert = nodeParent.OwnerDocument.CreateAttribute("CrossSection");
                attInsert.Value = item.CrossSectionType.ToString();
                // This assumes the written node already has at least one attribute; Attributes[0]
                // is null otherwise.
                temp.Attributes.InsertBefore(attInsert, temp.Attributes[0]);
            }
            return formulaNode;
        }

        /// <summary>
        /// 方法重写 : 获取当前类的一个新实例
        /// </summary>
        /// <returns>当前类的一个新实例</returns>
        protected override ICalcParam GetInstance()
        {
            // Each manager type returns its own concrete type so that copies keep the same
            // subclass.
            return new AirDuctInsulateManagerA();
        }
    }
}
