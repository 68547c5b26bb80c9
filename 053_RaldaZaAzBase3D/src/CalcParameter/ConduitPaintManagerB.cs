/*
 * Computes pipe painting quantities from per-material tables of diameter-to-factor rows, kept in a
 * dictionary keyed by material name. Calculate finds the material whose name equals the pipe's
 * material, asks it for the row matching the pipe's diameter, and multiplies the length by that
 * factor. When no row matches, it falls back to π·D·L with π taken as 3.14. ReadXmlNode and
 * WriteXmlNode map the tables to Material elements with Factor children.
 */
using System.Xml;
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.Component;
using RaldaZa.NetExtension.DataEx;

namespace RaldaZa.AzBase3D.CalcParameter
{
    /// <summary>
    /// 管道刷漆醇油漆工料计算管理对象（电气、给排水）
    /// </summary>
    public class ConduitPaintManagerB : DictionaryConvertParamManager<string, ConduitPaintMaterialB>
    {
        /// <summary>
        /// 初始化配管计算对象
        /// </summary>
        public ConduitPaintManagerB()
            : base("管道刷漆", "B")
        { }

        /// <summary>
        /// 添加一个数据对象
        /// </summary>
        /// <param name="data">数据对象</param>
        public override bool Add(ConduitPaintMaterialB data)
        {
            // Entries are keyed by their material name.
            return Add(data.Material, data);
        }

        /// <summary>
        /// 计算构件工料(不存储中间数据)
        /// </summary>
        /// <param name="componentObj">定额子目</param>
        /// <returns>计算结果（key为计算表达式，value为计算出来的结果）</returns>
        public override KeyValuePairEx<string, double> Calculate(AzComponent componentObj, double quantity)
        {
            // Non-管道 components yield null, as do pipes whose material has no table.
            if (componentObj.ComponentType != AzComponentType.管道)
                return null;
            Pipe pipeComponent = (Pipe)componentObj;

            KeyValuePairEx<string, double> returnValue = new KeyValuePairEx<string, double>();
            foreach (ConduitPaintMaterialB material in Item)
            {
                // Material names are compared by exact, case-sensitive string equality.
                if (material.Material != pipeComponent.Material)
                    continue;
                // GetPaintParam matches seamless pipes by outside diameter and all others by
                // nominal diameter.
                ConduitPaintDataB paintData = material.GetPaintParam(pipeComponent);  
                if (paintData != null)
                {
                    // e.g. quantity 10 and factor 0.0669 give the key "10*0.0669" and the value
                    // 0.669.
                    returnValue.Key = quantity.ToString() + "*" + paintData.Factor.ToString();
                    returnValue.Value = paintData.Factor * quantity;
                    return returnValue;
                }
                else
                {
                    // Fallback when no row matches: the outside diameter in mm is divided by 1000,
                    // so quantity 10 and diameter 60 give "10*0.06*3.14" and 1.884.
                    returnValue.Key = quantity.ToString() + "*" + (pipeComponent.OutsideDiameter / 1000) + "*3.14";
                    returnValue.Value = quantity * (pipeComponent.OutsideDiameter / 1000) * 3.14;
                    return returnValue;
                }
            }

            return null;
        }

        /// <summary>
        /// 读入xml节点数据
        /// </summary>
        /// <param name="nodeXml">xml节点数据</param>
        public override void ReadXmlNode(XmlElement nodeXml)
        {
            // One scratch variable receives both parsed numbers, so each is copied out before the
            // next TryParse.
            double value;
            foreach (XmlElement xe_material in nodeXml.ChildNodes)
            {
                string name = xe_material.GetAttribute("Name");
                string keyword = xe_material.GetAttribute("Keyword");

                if (name == "" || keyword == "")
                    continue;

                ConduitPaintMaterialB data_material = new ConduitPaintMaterialB(name, keyword);

                foreach (XmlElement xe_factor in xe_material.ChildNodes)
                {
                    // A Factor needs both Diameter and Value to parse or the row is skipped; the
                    // Diameter setter rounds to three places and throws for values not above zero.
                    if (!double.TryParse(xe_factor.GetAttribute("Diameter"), out value))
                        continue;
                    double diameter = value;

                    if (!double.TryParse(xe_factor.GetAttribute("Value"), out value))
                        continue;
                    double factor = value;

                    ConduitPaintDataB paintData = new ConduitPaintDataB();
                    paintData.Diameter = diameter;
                    paintData.Factor = factor;
                    data_material.Add(paintData);
                }

                // Each material is added under its trimmed name once all its rows are read.
                Add(data_material.Material, data_material);
            }
        }

        /// <summary>
        /// 写出数据到xml节点
        /// </summary>
        /// <param name="nodeParent">同级节点</param>
        /// <param name="paramName">节点名（默认为"Parameter"）</param>
        public override XmlElement WriteXmlNode(XmlElement nodeParent, string paramName = "Parameter")
        {
            // Base attributes are written first, then one Material element per table with one
            // Factor per row, in the shape ReadXmlNode reads.
            XmlElement muduleNode = base.WriteXmlNode(nodeParent, paramName);
            foreach (ConduitPaintMaterialB material in Item)
            {
                XmlElement nodeMaterial = nodeParent.OwnerDocument.CreateElement("Material");

                nodeMaterial.SetAttribute("Name", material.Material);
                nodeMaterial.SetAttribute("Keyword", material.Keyword);

                foreach (ConduitPaintDataB factor in material.Item)
                {
                    XmlElement nodeFactor = nodeParent.OwnerDocument.CreateElement("Factor");

                    nodeFactor.SetAttribute("Diameter", factor.Diameter.ToString());
                    nodeFactor.SetAttribute("Value", factor.Factor.ToString());

                    nodeMaterial.AppendChild(nodeFactor);
                }
                muduleNode.AppendChild(nodeMaterial);
            }
            return muduleNode;
        }

        /// <summary>
        /// 删除一个数据对象
        /// </summary>
        /// <param name="data">数据对象</param>
        public override bool Remove(ConduitPaintMaterialB data)
        {
            // Removes the entry stored under this object's material name.
            return Remove(data.Material);
        }

        protected override ICalcParam GetInstance()
        {
            return new ConduitPaintManagerB();
        }

        public override bool Insert(ConduitPaintMaterialB curData, ConduitPaintMaterialB newData, bool isAfter = false)
        {
            // The new entry is keyed by its material name.
            return Insert(curData, newData.Material, newData, isAfter);
        }
    }
}
