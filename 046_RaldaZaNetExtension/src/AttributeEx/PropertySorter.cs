/*
 * Orders the properties this ExpandableObjectConverter exposes by each property's
 * PropertyOrderAttribute key. GetProperties fetches the descriptors and passes
 * PropertyDescriptorCollection.Sort a name array built by GetVisiblePropertyNames. That method
 * gives every property a key: marked ones their OrderId, unmarked ones consecutive keys from 100.
 * It then sorts by key and then by name.
 */
using System.Collections.Generic;
using System.ComponentModel;

namespace RaldaZa.NetExtension.AttributeEx
{
    /// <summary>
    /// 按照特性——标志对象显示属性的顺序编号排序对象
    /// </summary>
    public class PropertySorter : ExpandableObjectConverter
    {
        /// <summary>
        /// Returning true tells callers that GetProperties is available, so the object can be
        /// expanded.
        /// </summary>
        public override bool GetPropertiesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        /// <summary>
        /// 按特性标志的编号排序
        /// </summary>
        public override PropertyDescriptorCollection GetProperties(ITypeDescriptorContext context, object value, System.Attribute[] attributes)
        {
            var pdc = TypeDescriptor.GetProperties(value, attributes);
            string[] visiblePropertyNames = this.GetVisiblePropertyNames(context, value, attributes);
            // The name array lists every property, so the resulting order follows it completely.
            return pdc.Sort(visiblePropertyNames);
        }

        /// <summary>
        /// 遍历出所有的属性，并且根据属性定义的Order进行顺序编号
        /// </summary>
        protected virtual string[] GetVisiblePropertyNames(ITypeDescriptorContext context, object value, System.Attribute[] attributes)
        {
            // 由于不是所有的属性都定义了PropertyOrderAttribute特性，
            // 先用一个100以后的无规律数字来表示没有定义PropertyOrderAttribute特性的属性，
            // 等下方便排除这种属性。
            int noSetValueSortKey = 100;

            // 获取要排序的属性
            var pdc = TypeDescriptor.GetProperties(value, attributes);

            List<KeyValuePair<int, string>> propertyPositions = new List<KeyValuePair<int, string>>();

            foreach (PropertyDescriptor pd in pdc)
            {
                System.Attribute attribute = pd.Attributes[typeof(PropertyOrderAttribute)];
                if (attribute == null)
                {
                    // 没有定义PropertyOrderAttribute的属性，添加默认顺序号
                    propertyPositions.Add(new KeyValuePair<int, string>(noSetValueSortKey, pd.Name));
                    // Rising keys 100, 101, ... keep unmarked properties in their enumeration
                    // order among themselves. An OrderId of 100 or more interleaves with them.
                    noSetValueSortKey++;
                }
                else
                {
                    // 保存定义有PropertyOrderAttribute的属性顺序号
                    var poa = (PropertyOrderAttribute)attribute;
                    propertyPositions.Add(new KeyValuePair<int, string>(poa.OrderId, pd.Name));
                }
            }

            // 按照key进行排序
            propertyPositions.Sort((x, y) => {
                var result = x.Key.CompareTo(y.Key);
                if (result == 0)
                {
                    // Equal keys fall back to a name comparison, so (2,'B') and (2,'A') give A
                    // then B. With marks A=2, B unmarked and C=1, the result is C, A, B.
                    result = x.Value.CompareTo(y.Value);
                }
                return result;
            });

            // 创建一个数组
            var visiblePropertyNames = new string[propertyPositions.Count];
            // 把顺序好的属性名放到数组中返回去
            for (int i = 0; i < propertyPositions.Count; i++)
            {
                visiblePropertyNames[i] = propertyPositions[i].Value;
            }
            return visiblePropertyNames;
        }
    }
}
