using System;
using RaldaZa.AzBase3D.BaseData;

namespace RaldaZa.AzBase3D.EventArg
{
    /// <summary>
    /// 工程系统属性改变事件的参数
    /// </summary>
    public class ProjectSystemChangedEventArgs : EventArgs
    {
        private readonly AzSystemBase _system;
        private readonly ProjectSystemPropertyType _propertyType;

        /// <summary>被修改的系统</summary>
        public AzSystemBase System
        {
            get { return _system; }
        }

        /// <summary>被修改的属性</summary>
        public ProjectSystemPropertyType PropertyType
        {
            get { return _propertyType; }
        }

        public ProjectSystemChangedEventArgs(AzSystemBase system, ProjectSystemPropertyType propertyType)
        {
            _system = system;
            _propertyType = propertyType;
        }
    }
}
