/*
 * Attaches an integer order key to a property; PropertySorter reads OrderId and lists smaller keys
 * first, placing unmarked properties at keys from 100 upward.
 */
namespace RaldaZa.NetExtension.AttributeEx
{
    /// <summary>
    /// 特性——标志对象显示属性的编号(值越小越靠前)
    /// </summary>
    [System.AttributeUsage(System.AttributeTargets.Property)]
    public class PropertyOrderAttribute : System.Attribute
    {
        private readonly int _orderId;

        public int OrderId => _orderId;

        /// <summary>
        /// 特性——标志对象显示属性的编号(值越小越靠前)
        /// </summary>
        /// <param name="orderId">编号</param>
        public PropertyOrderAttribute(int orderId)
        {
            this._orderId = orderId;
        }
    }
}
