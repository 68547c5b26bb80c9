/*
 * Keeps the sum conditions of a project per component type, holding one SumConditionnData for each
 * type in a dictionary. The Add methods create a type's entry the first time it is needed. The
 * Remove methods drop an entry once what it holds has become empty. State is persisted as a
 * SumCondition element with one ComponentType child per entry. ReadFromXml and
 * ImportPredefinedTemplate rebuild entries from such XML through ImportXmlToConditionData, and
 * CopyFrom and DeepClone reuse the same write-then-read round trip instead of copying fields one
 * by one.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.DataEx;

namespace RaldaZa.AzBase3D.Document
{
    /// <summary>
    /// 构件统计条件管理对象
    /// </summary>
    public class SumConditionManager : IProjectDocumentXml, NetExtension.ICopyFrom<SumConditionManager>
    {
        #region 字段
        /// <summary>
        /// Holds at most one entry per component type. The stored objects are handed out by
        /// reference from the Add methods and GetConditionData, so a change made through a returned
        /// instance is a change to this manager.
        /// </summary>
        private readonly Dictionary<AzComponentType, SumConditionnData> dicCondition = new Dictionary<AzComponentType, SumConditionnData>();
        /// <summary>
        /// 以构件统计条件统计明细表
        /// </summary>
        public bool IsSumByCondition { get; set; }
        #endregion

        #region 构造函数
        public SumConditionManager()
        {
            // New managers sum by condition; ReadFromXml overrides this only when the attribute
            // parses as a bool.
            IsSumByCondition = true;
        }
        #endregion

        #region 公有方法
        /// <summary>
        /// 向指定的构件类型添加合成构件条件
        /// </summary>
        /// <param name="componentType">构件类型</param>
        /// <param name="condition">合成条件</param>
        public SumConditionnData AddCondition(AzComponentType componentType, LogicExpression condition)
        {
            SumConditionnData conditionData;
            if (dicCondition.TryGetValue(componentType, out conditionData))
            {
                // For an existing entry, SumConditionnData.AddCondition validates before storing
                // anything, so a rejected condition leaves the entry unchanged.
                conditionData.AddCondition(condition);
            }
            else
            {
                // For a new type the condition is added before the entry is stored, so if
                // AddCondition throws (equal condition, constant left operand, formula that cannot
                // be evaluated) no empty entry is left behind.
                conditionData = new SumConditionnData(componentType);
                conditionData.AddCondition(condition);
                dicCondition.Add(componentType, conditionData);
            }
            return conditionData;
        }
        /// <summary>
        /// 向指定的构件类型中添加总属性信息统计时应该排除的构件属性
        /// </summary>
        /// <param name="componentType"></param>
        /// <param name="propertyName"></param>
        public SumConditionnData AddExcludeProperty(AzComponentType componentType, string propertyName)
        {
            SumConditionnData conditionData;
            if (!dicCondition.TryGetValue(componentType, out conditionData))
            {
                conditionData = new SumConditionnData(componentType);
                dicCondition.Add(componentType, conditionData);
            }
            // ExcludeProperties is a set, so adding a name that is already excluded changes
            // nothing; the entry is still returned.
            conditionData.ExcludeProperties.Add(propertyName);
            return conditionData;
        }
        /// <summary>
        /// 向指定的构件类型中添加DisplayName属性的格式化信息（仅能使用白名单之外的构件属性名称）
        /// </summary>
        /// <param name="componentType"></param>
        /// <param name="format"></param>
        /// <returns></returns>
        public SumConditionnData AddDisplayNameFormate(AzComponentType componentType, string format)
        {
            // Blank formats are refused here because the DisplayNameFormat setter would quietly
            // store "" for them; clearing a format goes through RemoveDisplayFormat.
            if (string.IsNullOrWhiteSpace(format))
                throw new Exception("参数“format”不能为空！");
            SumConditionnData conditionData;
            if (!dicCondition.TryGetValue(componentType, out conditionData))
            {
                conditionData = new SumConditionnData(componentType);
                dicCondition.Add(componentType, conditionData);
            }
            // The setter trims the text and throws if a referenced property name does not exist on
            // this component type, in which case the previous format stays in place.
            conditionData.DisplayNameFormat = format;
            return conditionData;
        }

        /// <summary>
        /// 将所有数据（包括统计条件和相关信息）移除
        /// </summary>
        public void Clear()
        {
            // Only the per-type entries go; IsSumByCondition keeps its current value.
            dicCondition.Clear();
        }
        /// <summary>
        /// 从另一个对象拷贝
        /// </summary>
        public void CopyFrom(SumConditionManager otherData)
        {
            // Copying from this same instance returns at once. A null otherData is not equal to
            // this, so the WriteToXml call below then throws.
            if (Equals(otherData))
            {
                return;
            }
            // The other manager is written into a scratch document and read back, so this instance
            // gets its own SumConditionnData objects and the other's IsSumByCondition value
            // instead of shared references.
            XmlDocument document = new XmlDocument();
            XmlElement elemRoot = document.CreateElement("Root");
            XmlElement elemData = otherData.WriteToXml(elemRoot);
            ReadFromXml(elemData);
        }
        /// <summary>
        /// 创建一个数据深度克隆对象
        /// </summary>
        /// <returns></returns>
        public SumConditionManager DeepClone()
        {
            // Same round trip as CopyFrom, so the clone owns fresh SumConditionnData objects and
            // later edits on either side do not reach the other.
            XmlDocument document = new XmlDocument();
            XmlElement elemRoot = document.CreateElement("Root");
            XmlElement elemData = this.WriteToXml(elemRoot);
            SumConditionManager newObj = new SumConditionManager();
            newObj.ReadFromXml(elemData);
            return newObj;
        }
        /// <summary>
        /// 返回指定构件类型的统计条件数据，若没有则返回null
        /// </summary>
        /// <param name="componentType"></param>
        /// <returns></returns>
        public SumConditionnData GetConditionData(AzComponentType componentType)
        {
            SumConditionnData conditionData;
            if (dicCondition.TryGetValue(componentType, out conditionData)) return conditionData;
            return null;
        }
        /// <summary>
        /// 更新统计条件为预设值
        /// </summary>
        /// <param name="specialityCategory"></param>
        /// <param name="componentType">默认为AzComponentType.未定义，表示全部更新；否则仅更新指定构件完统计条件</param>
        public void ImportPredefinedTemplate(AzSpecialityCategory specialityCategory, AzComponentType componentType = AzComponentType.未定义)
        {
            XmlDocument document = ConfigFile.GetProjectTemplate();
            // With 未定义 the whole SumCondition node of the speciality replaces everything,
            // including IsSumByCondition; if the template has no node for that speciality, all
            // entries are cleared and IsSumByCondition is left as it was.
            if (componentType == AzComponentType.未定义)
            {
                XmlNode nodeSum = document.SelectSingleNode("/Template/SumCondition[@SpecialityCategory='" + specialityCategory.ToString() + "']");
                if (nodeSum == null)
                    Clear();
                else
                    ReadFromXml((XmlElement)nodeSum);
                return;
            }
            // The single-type lookup takes the node for this type from the SumCondition node of
            // this speciality category.
            XmlNode nodeComponentSum = document.SelectSingleNode("/Template/SumCondition[@SpecialityCategory='" + specialityCategory.ToString() + "']/ComponentType[@Type='" + componentType.ToString() + "']");
            if (nodeComponentSum == null)
            {
                // A type absent from the template loses its entry instead of keeping its old
                // conditions.
                dicCondition.Remove(componentType);
                return;
            }
            SumConditionnData conditionData;
            // An existing entry is refilled in place, so a SumConditionnData obtained earlier from
            // GetConditionData shows the template values afterwards.
            if (!dicCondition.TryGetValue(componentType, out conditionData))
            {
                conditionData = new SumConditionnData(componentType);
                dicCondition.Add(componentType, conditionData);
            }
            ImportXmlToConditionData(conditionData, (XmlElement)nodeComponentSum);
        }

        /// <summary>
        /// 删除指定类型构件的构件统计条件（该类型构件的ConditionData将被移除）
        /// </summary>
        /// <param name="componentType"></param>
        /// <returns></returns>
        public bool RemoveCondition(AzComponentType componentType)
        {
            return dicCondition.Remove(componentType);
        }
        /// <summary>
        /// 删除统计条件
        /// </summary>
        /// <param name="componentType"></param>
        /// <param name="condition"></param>
        /// <returns></returns>
        public bool RemoveCondition(AzComponentType componentType, LogicExpression condition)
        {
            SumConditionnData conditionData;
            if (dicCondition.TryGetValue(componentType, out conditionData))
            {
                if (conditionData.RemoveCondition(condition))
                {
                    // The entry is dropped only when nothing is left in it: no conditions, no
                    // excluded properties and no display-name format.
                    if (conditionData.Item.Count == 0 && conditionData.ExcludeProperties.Count == 0 && string.IsNullOrEmpty(conditionData.DisplayNameFormat))
                    {
                        dicCondition.Remove(componentType);
                    }
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// 移除指定构件类型的DisplayName属性所以用来显示的属性和格式
        /// </summary>
        /// <param name="componentType"></param>
        /// <returns></returns>
        public bool RemoveDisplayFormat(AzComponentType componentType)
        {
            SumConditionnData conditionData;
            if (dicCondition.TryGetValue(componentType, out conditionData))
            {
                // With no conditions and no excluded properties the whole entry goes; otherwise
                // only the format is cleared. The result is true whenever the type had an entry,
                // even one without a format.
                if (conditionData.ExcludeProperties.Count == 0 && conditionData.Item.Count == 0)
                    dicCondition.Remove(componentType);
                else
                    conditionData.DisplayNameFormat = "";
                return true;
            }
            else
                return false;
        }
        /// <summary>
        /// 移除除去特性属性，如果结果无任何内容，删除该构件类型对应数据
        /// </summary>
        /// <param name="componentType"></param>
        /// <param name="propertyName"></param>
        public bool RemoveExcludeProperty(AzComponentType componentType, string propertyName)
        {
            SumConditionnData conditionData;
            if (dicCondition.TryGetValue(componentType, out conditionData))
            {
                if (conditionData.ExcludeProperties.Remove(propertyName))
                {
                    if (conditionData.ExcludeProperties.Count == 0 && conditionData.Item.Count == 0 && string.IsNullOrEmpty(conditionData.DisplayNameFormat))
                    {
                        dicCondition.Remove(componentType);
                    }
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Expects an element laid out as WriteToXml writes it. Existing entries are discarded
        /// first, so afterwards the manager holds only what the XML lists. Every child element is
        /// read as a ComponentType node whatever its tag name.
        /// </summary>
        public void ReadFromXml(XmlElement nodeData)
        {
            bool blnTemp;
            if (bool.TryParse(nodeData.GetAttribute("IsSumByCondition"), out blnTemp)) IsSumByCondition = blnTemp;
            dicCondition.Clear();
            AzComponentType componentType;
            foreach (XmlElement element in nodeData.SelectNodes("*"))
            {
                // Children whose Type attribute is not a name of AzComponentType are skipped.
                if (!Enum.TryParse(element.GetAttribute("Type"), out componentType))
                {
                    continue;
                }
                SumConditionnData conditionData = new SumConditionnData(componentType);
                ImportXmlToConditionData(conditionData, element);
                // Two children with the same Type make Dictionary.Add throw an ArgumentException,
                // after the earlier children have already been loaded.
                dicCondition.Add(componentType, conditionData);
            }
        }
        public override string ToString()
        {
            // Reports how many component types have an entry, for example "Count=3".
            return "Count=" + dicCondition.Count.ToString();
        }
        /// <summary>
        /// Appends one SumCondition element to nodeParent and returns it; nodeParent must belong to
        /// an XmlDocument because every node is created from its OwnerDocument. Layout:
        /// SumCondition(IsSumByCondition) holding ComponentType(Type, DisplayNameFormat,
        /// ExcludeProperty) elements, each holding Condition(LOperand, Operator, ROperand)
        /// elements.
        /// </summary>
        public XmlElement WriteToXml(XmlElement nodeParent)
        {
            XmlElement nodeData = nodeParent.OwnerDocument.CreateElement("SumCondition");
            nodeData.SetAttribute("IsSumByCondition", this.IsSumByCondition.ToString());
            foreach (var keyValue in dicCondition)
            {
                XmlElement nodeComonentType = nodeData.OwnerDocument.CreateElement("ComponentType");
                nodeComonentType.SetAttribute("Type", keyValue.Key.ToString());
                nodeComonentType.SetAttribute("DisplayNameFormat", keyValue.Value.DisplayNameFormat);
                // Excluded names are joined with commas, e.g. {"A","B"} becomes "A,B".
                // ImportXmlToConditionData splits on ',' and '、' when reading back, so a name
                // containing either character comes back as separate pieces.
                nodeComonentType.SetAttribute("ExcludeProperty", string.Join(",", keyValue.Value.ExcludeProperties));
                // Conditions are written in Item order, which is the sorted order
                // SumConditionnData keeps.
                foreach (LogicExpression condition in keyValue.Value.Item)
                {
                    XmlElement condtionNode = nodeParent.OwnerDocument.CreateElement("Condition");
                    condtionNode.SetAttribute("LOperand", condition.LeftOperand);
                    condtionNode.SetAttribute("Operator", condition.OperatorType.ToString());
                    condtionNode.SetAttribute("ROperand", condition.RightOperand);
                    nodeComonentType.AppendChild(condtionNode);
                }
                nodeData.AppendChild(nodeComonentType);
            }
            nodeParent.AppendChild(nodeData);
            return nodeData;
        }
        #endregion

        #region 内部方法
        /// <summary>
        /// Replaces the whole content of conditionData with what one ComponentType node holds: it
        /// clears first, then sets the format, the excluded properties and the conditions. The
        /// format goes through the validating setter, so an unknown property name in it throws.
        /// </summary>
        private void ImportXmlToConditionData(SumConditionnData conditionData, XmlElement nodeData)
        {
            conditionData.Clear();
            conditionData.DisplayNameFormat = nodeData.GetAttribute("DisplayNameFormat");
            // A missing or empty attribute yields one empty piece, which the loop skips, so a
            // blank name is never excluded; "A,B、C" gives A, B and C.
            var arrExcludeProperty = nodeData.GetAttribute("ExcludeProperty").Split(',', '、');
            foreach (var propertyItem in arrExcludeProperty)
            {
                if (string.IsNullOrEmpty(propertyItem))
                {
                    continue;
                }
                conditionData.ExcludeProperties.Add(propertyItem);
            }
            LogicOperatorType logicOperatorType;
            // Every child element is read as a Condition, and ones whose Operator does not parse
            // are skipped. Conditions bypass the formula test in AddCondition, and an equal
            // condition already in its group is dropped silently because the boolean result is
            // ignored.
            foreach (XmlElement element in nodeData.SelectNodes("*"))
            {
                if (!Enum.TryParse(element.GetAttribute("Operator"), out logicOperatorType))
                {
                    continue;
                }
                LogicExpression logicExpress = new LogicExpression(element.GetAttribute("LOperand"), logicOperatorType, element.GetAttribute("ROperand"));
                conditionData.AddConditionWithoutCheck(logicExpress);
            }
        }
        #endregion


    }
}
