/*
 * Stores string key-value pairs on Revit elements through extensible storage, and gathers element
 * lists from a document. NewSchemaBuilder registers or looks up one schema, identified by guidstr,
 * that holds a string-to-string map, and returns an entity seeded with a "psd" key; AddProperty
 * attaches such an entity to an element. GetPropertyValue and SetPropertyValue then find that
 * schema among the element's schema GUIDs through GetCXEntitySG, and read or upsert one key of the
 * map. The remaining helpers collect linear dimensions, parameter elements by name and family type
 * parameters by name.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

using Autodesk.Revit.DB;
using Autodesk.Revit.DB.ExtensibleStorage;

namespace EncryptionClass
{
    public class PubClass
    {
        /// <summary>
        /// Written in upper case, while Guid.ToString gives lower case, hence the case-insensitive
        /// compare in GetCXEntitySG.
        /// </summary>
        public static string guidstr = "D8301329-F207-43B8-8881-634FD344F350";

        //存储用Schema
        public static Entity NewSchemaBuilder(Document doc)
        {
            Guid shemaId = new Guid(guidstr);

            SchemaBuilder builder = new SchemaBuilder(shemaId);
            builder.SetReadAccessLevel(AccessLevel.Public);
            builder.SetWriteAccessLevel(AccessLevel.Public);
            builder.SetSchemaName("CXProperty");
            // 创建一个子构件字段
            FieldBuilder fieldbuilder = builder.AddMapField("数据集合", typeof(string), typeof(string));
            // 添加子构建的文本描述
            fieldbuilder.SetDocumentation("Property Name");
            Schema schema;
            // Finish throws when a schema with this GUID already exists in the session, so a
            // second call looks up the registered schema instead.
            try //防止重复schema
            {
                schema = builder.Finish();
            }
            catch (Exception)
            {
                schema = Schema.Lookup(shemaId);
                if (schema == null) return null;
            }
            // 生成新的属性数据
            IDictionary<string, string> dataDic = new Dictionary<string, string>();
            // A new entity's map holds one key, "psd", with an empty value; the entity is only
            // built here and reaches an element through AddProperty.
            dataDic.Add("psd", "");
            Entity entity = new Entity(schema);
            // 获得构建完成的子构建
            Field field = schema.GetField("数据集合");

            entity.Set<IDictionary<string, string>>(field, dataDic);

            return entity;
        }

        //拿property的值
        public static string GetPropertyValue(Element element, string name, Document m_doc)
        {
            if (element == null) return "";
            // An element without extensible storage, without this schema, or without the requested
            // key reads as an empty string.
            if (element.GetEntitySchemaGuids().Count < 1) return "";
            Guid CZGuid = GetCXEntitySG(element.GetEntitySchemaGuids().ToList());
            if (CZGuid.Equals(new Guid())) return "";
            Schema schema = Schema.Lookup(CZGuid);
            if (schema == null) return "";
            Entity entity = element.GetEntity(schema);
            if (entity == null || entity.Schema == null) return "";
            Field PsdField = schema.GetField("数据集合");
            if (PsdField != null)
            {
                IDictionary<string, string> psd = entity.Get<IDictionary<string, string>>(PsdField);

                if (psd.ContainsKey(name))
                    return psd[name];
            }
            return "";
        }

        public static Guid GetCXEntitySG(List<Guid> guids)
        {
            foreach (Guid guid in guids)
            {
                // Both sides are lower-cased so that the upper-case guidstr can equal the
                // lower-case text Guid.ToString produces.
                if (guidstr.ToLower() == guid.ToString().ToLower())
                    return guid;
            }
            // When no GUID matches, the default Guid is returned, which callers test with
            // Equals(new Guid()) before going further.
            return new Guid();
        }

        //赋值property
        public static void SetPropertyValue(Element element, string name, string value, Document m_doc)
        {
            if (element == null) return;
            if (value == null) value = "";
            if (element == null || element.GetEntitySchemaGuids().Count == 0) return;
            Guid CZGuid = GetCXEntitySG(element.GetEntitySchemaGuids().ToList());
            SetEntityValue(element, CZGuid, name, value, m_doc);
        }

        private static void SetEntityValue(Element element, Guid guid, string name, string value, Document m_doc)
        {
            // Reached with the default Guid when the element carries extensible storage but not
            // this schema; nothing is written then.
            if (guid.Equals(new Guid())) return;
            Schema schema = Schema.Lookup(guid);
            Entity entity = element.GetEntity(schema);
            if (entity == null || entity.Schema == null) return;

            Field psdField = schema.GetField("数据集合");
            if (psdField == null) return;

            IDictionary<string, string> psd = entity.Get<IDictionary<string, string>>(psdField);
            // Remove followed by Add acts as an upsert: setting "psd" to "abc" on the map {psd:
            // ""} leaves {psd: "abc"}, while a new name becomes another key.
            if (psd.ContainsKey(name))
                psd.Remove(name);
            psd.Add(name, value);


            // The changed map is set on the entity and the entity is written back onto the
            // element; this modifies the document, so an open transaction is needed, which under
            // manual mode the calling command must start.
            entity.Set<IDictionary<string, string>>(psdField, psd);
            element.SetEntity(entity);
        }
        #region 获取尺寸标注
        /// <summary>
        /// 线性尺寸
        /// </summary>
        /// <param name="document"></param>
        /// <returns></returns>
        public static List<Dimension> GetDimensions(Document document)
        {
            List<Dimension> dimension = new FilteredElementCollector(document)
                .OfClass(typeof(Dimension)).ToElements().ToList()
                .Cast<Dimension>().ToList();
            List<Dimension> LinearDimensions = new List<Dimension>();
            foreach (Dimension dim in dimension)
            {
                // Only dimensions whose shape is Linear are kept; every other shape is dropped.
                if (dim.DimensionShape == DimensionShape.Linear)
                {
                    LinearDimensions.Add(dim);
                }
            }
            return LinearDimensions;
        }

        #endregion 
        #region 类型参数
        public static Dictionary<String, ElementId> GetParameterElementDic(Document doc)
        {
            List<Element> paraList = new FilteredElementCollector(doc)
                    .OfClass(typeof(ParameterElement)).ToList();

            Dictionary<string, ElementId> paraDic = new Dictionary<string, ElementId>();
            foreach (Element ele in paraList)
                if (!paraDic.ContainsKey(ele.Name)) paraDic.Add(ele.Name, ele.Id);
            return paraDic;
        }
        #endregion

        #region 只显示和不显示某型号构件
        public static void HiheAndShowElement(Document document, bool isHide)
        {
        }
        #endregion

        #region 转字典
        public static Dictionary<string, Parameter> GetParasDic(Document document)
        {
            Dictionary<string, Parameter> ParasDic = new Dictionary<string, Parameter>();
            // Collects family types, not placed instances, restricted to one built-in category
            // given by its numeric value.
            List<Element> elem_list = new FilteredElementCollector(document)
           .OfClass(typeof(FamilySymbol))
           .OfCategory((BuiltInCategory)(-2003000))
           .ToElements().ToList();
            foreach (Element elem in elem_list)
            {
                foreach (Parameter para in elem.Parameters)
                {
                    // Names are merged across all family types, so each entry holds the Parameter
                    // of the first type that had that name.
                    if (!ParasDic.ContainsKey(para.Definition.Name))
                    {
                        ParasDic.Add(para.Definition.Name, para);
                    }
                }
            }

            return ParasDic;
        }
        #endregion
        /// <summary>
        /// 添加属性
        /// </summary>
        /// <param name="element">Element对象</param>
        /// <param name="entity">Entity对象</param>
        /// <returns>设置成功为true,设置失败为false</returns>
        /// 
#pragma warning disable CS0618 // 类型或成员已过时
        public static bool AddProperty(Element element, Entity entity)
        {
            bool result = false;
            // A null element or entity, or an entity without a schema, gives false with nothing
            // changed.
            if ((element == null) || (entity == null) || (entity.Schema == null)) return result;

            if (element.GetEntitySchemaGuids().Count == 0)
            {
                element.SetEntity(entity);
                result = true;
            }
            else
            {
                // The entity is attached only when the element does not already carry its schema;
                // otherwise nothing is written and false is returned.
                bool isHaved = false;
                foreach (Guid guid in element.GetEntitySchemaGuids())
                {
                    if (guid.Equals(entity.SchemaGUID))
                        isHaved = true;
                }

                if (!isHaved)
                {
                    element.SetEntity(entity);
                    result = true;
                }
            }
            return result;
#pragma warning restore CS0618 // 类型或成员已过时
        }
    }
}
