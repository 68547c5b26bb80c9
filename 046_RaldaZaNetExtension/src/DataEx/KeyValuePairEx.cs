/*
 * Mutable key/value pair for list controls: a class with settable properties and a parameterless
 * constructor, whose ToString shows both parts.
 */
namespace RaldaZa.NetExtension.DataEx
{
    /// <summary>
    /// 用于列表框的项对象，定义了显示值及实际值
    /// </summary>
    /// <typeparam name="TKey"></typeparam>
    /// <typeparam name="TValue"></typeparam>
    public class KeyValuePairEx<TKey, TValue>
    {
        /// <summary>
        /// 关键词，绑定控件显示时一般用于Display
        /// </summary>
        public TKey Key { get; set; }

        /// <summary>
        /// 值
        /// </summary>
        public TValue Value { get; set; }

        public KeyValuePairEx()
        {
        }

        public KeyValuePairEx(TKey key, TValue value)
        {
            this.Key = key;
            this.Value = value;
        }

        public override string ToString()
        {
            // Builds text like [Apple,3]; a null key or value prints as the word null, as in
            // [null,3], instead of throwing.
            string result = (Key is null) ? "[null," : ("[" + this.Key.ToString() + ",");
            return (Value is null) ? result + "null]" : result + this.Value.ToString() + "]";
        }
    }
}
