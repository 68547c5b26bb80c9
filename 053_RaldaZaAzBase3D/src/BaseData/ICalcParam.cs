using System.Collections.Generic;
using System.Xml;
using RaldaZa.AzBase3D.Component;
using RaldaZa.AzBase3D.Document;
using RaldaZa.AzBase3D.EventArg;
using RaldaZa.NetExtension.DataEx;

namespace RaldaZa.AzBase3D.BaseData
{
    /// <summary>
    /// 计算参数
    /// </summary>
    public interface ICalcParam : ICalcXml
    {
        /// <summary>定额代码名</summary>
        string CodeName { get; set; }
        /// <summary>参数名</summary>
        string DataName { get; }
        /// <summary>类型名</summary>
        string FormatType { get; }
        /// <summary>从同类型的参数对象复制数据</summary>
        bool CopyFrom(ICalcParam otherCalcParam);
        /// <summary>深度复制当前对象</summary>
        ICalcParam DeepClone();
        /// <summary>清空参数数据</summary>
        void Clear();
    }

    /// <summary>
    /// 可读写xml节点的计算参数
    /// </summary>
    public interface ICalcXml
    {
        void ReadXmlNode(XmlElement nodeXml);
        XmlElement WriteXmlNode(XmlElement nodeParent, string paramName = "Parameter");
    }

    /// <summary>
    /// 计算转换参数：由构件及其统计数量换算工程量
    /// </summary>
    public interface IConvertParam : ICalcParam, ICalcXml
    {
        /// <summary>根据组件对象和统计数量，获取按公式计算的工程量和清单名称</summary>
        KeyValuePairEx<string, double> Calculate(AzComponent componentObj, double quantity);
    }

    /// <summary>
    /// 工程文档中读写xml的数据
    /// </summary>
    public interface IProjectDocumentXml
    {
        void ReadFromXml(XmlElement nodeData);
        XmlElement WriteToXml(XmlElement nodeParent);
    }

    /// <summary>
    /// 工程文档
    /// </summary>
    public interface IProjectDocument
    {
        BillQuotaManager BillQuotaManager { get; }
        Dictionary<int, Dictionary<string, string>> Cpt3DProperty { get; }
        bool IsDisplayPrice { get; set; }
        string MaterialPrice { get; set; }
        string MachineryPrice { get; set; }
        ProjectDocumentPattern Pattern { get; }
        ProjectProperty ProjectProperty { get; }
        int AddComponentProperty(Dictionary<string, string> dicProperty, int propertyId = 0);
        int AddComponentProperty2(Dictionary<string, string> dicProperty);
        AzComponent GetComponent(int propertyId);
        string GetComponentName(int propertyId);
        Dictionary<string, string> GetComponentProperty(int propertyId);
        AzComponentType GetComponentType(int propertyId);
        BillItemData GetUserBillMatch(int propertyId);
        QuotaItemData[] GetUserQuotaMatch(int propertyId);
        bool IsComponentExist(int propertyId);
        bool ReadFromXml(XmlDocument xmlDoc);
        /// <summary>通知工程文档执行数据操作以外的扩展操作</summary>
        void NotifyExecuteExtensibleEvent(ProjectDocumentExtensibleEventArgs e);
    }

    /// <summary>
    /// 具有属性Id的数据
    /// </summary>
    public interface IPropertyId
    {
        int PropertyId { get; }
    }

    /// <summary>
    /// 具有构件名称的数据
    /// </summary>
    public interface IComponentName
    {
        string Name { get; }
    }
}

namespace RaldaZa.AzBase3D
{
    /// <summary>
    /// 种类工程
    /// </summary>
    public interface IKindProject
    {
        byte ID { get; }
        string Name { get; set; }
        AzSpecialityCategory SpecialityCategory { get; }
    }
}
