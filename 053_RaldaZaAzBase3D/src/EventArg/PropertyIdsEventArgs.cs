/*
 * Hands a set of property-value ids to event handlers as a read-only list.
 */
using System;
using System.Collections.ObjectModel;

namespace RaldaZa.AzBase3D.EventArg
{
    /// <summary>
    /// 属性值编号相关事件传递的参数类
    /// </summary>
    public class PropertyIdsEventArgs : EventArgs
    {
        private readonly ReadOnlyCollection<int> _propertyIdItem = null;

        public ReadOnlyCollection<int> PropertyIdItem
        {
            get { return _propertyIdItem; }
        }

        public PropertyIdsEventArgs(int[] propertyIds)
        {
            // The wrapper does not copy propertyIds, so later changes to that array show through,
            // and a null array throws ArgumentNullException.
            _propertyIdItem = new ReadOnlyCollection<int>(propertyIds);
        }
    }
}
