/*
 * Abstract base for output parameters that carry a fixed integer property id and a name, both set
 * once in the constructor. The name is shown first among the browsable properties, and the id is
 * hidden from property browsing.
 */
using System;
using RaldaZa.NetExtension.DataEx;
using RaldaZa.NetExtension.AttributeEx;
using System.ComponentModel;

namespace RaldaZa.AzBase3D.BaseData
{
    /// <summary>
    /// 可输出系统数据类型的数据输出参数抽像类
    /// </summary>
    [TypeConverter(typeof(PropertySorter))]
    public abstract class ExternalConvertParam : IPropertyId, IComponentName
    {
        /// <summary>
        /// 获取一个值，该值指示当前属性值是否为默认值
        /// </summary>
        public abstract bool IsDefault { get; }

        #region 构造函数

        /// <summary>
        /// 构造当前类的新实例
        /// </summary>
        /// <param name="propertyId">唯一属性Id标识</param>
        /// <param name="name">系统名称</param>
        public ExternalConvertParam(int propertyId, string name)
        {
            // A null name and a name that is empty after trimming both throw the same exception.
            if (name == null)
            {
                throw new Exception("构造函数参数“name”不能为空！");
            }
            // The name is stored trimmed, so " A " is kept as "A".
            name = name.Trim();
            if (name.Length == 0)
            {
                throw new Exception("构造函数参数“name”不能为空！");
            }
            _name = name;
            _propertyId = propertyId;
        }

        #endregion

        #region  属性

        /// <summary>
        /// Read-only after construction; subclasses can override Name but cannot change this field.
        /// </summary>
        private readonly string _name = "";
        /// <summary>
        /// 获取构件名称
        /// </summary>
        [DisplayName("构件名称")]
        [PropertyOrder(1)]
        public virtual string Name
        {
            get
            {
                return _name;
            }
        }

        private readonly int _propertyId;
        /// <summary>
        /// 获取构件属性Id
        /// </summary>
        [Browsable(false)]
        public int PropertyId
        {
            get
            {
                return _propertyId;
            }
        }

        #endregion
    }
}
