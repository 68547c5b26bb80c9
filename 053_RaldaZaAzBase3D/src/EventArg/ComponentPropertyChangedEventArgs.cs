using System;
using RaldaZa.AzBase3D.AzEnum;

namespace RaldaZa.AzBase3D.EventArg
{
    /// <summary>
    /// 构件属性改变事件的参数
    /// </summary>
    public class ComponentPropertyChangedEventArgs : EventArgs
    {
        private readonly ComponentPropertyType _propertyType;

        /// <summary>被修改的属性</summary>
        public ComponentPropertyType PropertyType
        {
            get { return _propertyType; }
        }

        public ComponentPropertyChangedEventArgs(ComponentPropertyType propertyType)
        {
            _propertyType = propertyType;
        }
    }
}
