/*
 * Keeps each value in two stores at once: a dictionary for lookup by key, and a list that sets
 * display and sort order. Item shows the list read-only, and IListSource hands the same list to
 * data binding. Both stores are private, so a derived class can only fill them through the
 * protected keyed Add and Insert, which update the two together; the keyed Remove, Remove by value
 * and Clear also update both. Sort reorders only the list, so key lookup is unaffected by it.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Collections.ObjectModel;
using System.Collections;

namespace RaldaZa.NetExtension.DataEx
{
    /// <summary>
    /// 泛型字典列表管理器。实现自身类型列表与可排序列表类型转换
    /// </summary>
    /// <typeparam name="TKey"></typeparam>
    /// <typeparam name="TValue"></typeparam>
    public abstract class DataDictionaryManager<TKey, TValue> : IListSource
    {
        /// <summary>
        /// Live read-only view over lisValue, created in the constructor; adds, removes and sorts
        /// on the list show through it without rebuilding.
        /// </summary>
        readonly ReadOnlyCollection<TValue> _item;

        /// <summary>
        /// 添加数据
        /// </summary>
        /// <param name="data"></param>
        /// <returns>若添加成功，则返回true，否则返回false</returns>
        public abstract bool Add(TValue data);
        /// <summary>
        /// 将新数据插入指定数据的互补位置
        /// </summary>
        /// <param name="curData">指定数据</param>
        /// <param name="newData">新数据</param>
        /// <param name="isAfter">true表示插入指定数据之后，否则反之</param>
        public abstract bool Insert(TValue curData, TValue newData, bool isAfter = false);

        readonly List<TValue> lisValue = new List<TValue>();
        /// <summary>
        /// Each key appears once, which is how the keyed Add and Insert reject duplicates.
        /// </summary>
        readonly Dictionary<TKey, TValue> dicValue = new Dictionary<TKey, TValue>();

        /// <summary>
        /// 使用指定的key添加数据
        /// </summary>
        protected bool Add(TKey key, TValue value)
        {
            // Only the key is checked, so two keys may hold equal values; Insert, by contrast,
            // also rejects a value already in the list. A null key makes the dictionary throw
            // ArgumentNullException.
            if (dicValue.ContainsKey(key))
            {
                return false;
            }
            else
            {
                dicValue.Add(key, value);
                lisValue.Add(value);

                return true;
            }
        }
        /// <summary>
        /// 将新数据插入指定数据的互补位置
        /// </summary>
        /// <param name="curData">指定数据</param>
        /// <param name="newDataKey">新数据键</param>
        /// <param name="newData">新数据</param>
        /// <param name="isAfter">true表示插入指定数据之后，否则反之</param>
        protected bool Insert(TValue curData, TKey newDataKey, TValue newData, bool isAfter)
        {
            // Two duplicate checks: the key must be new, and no equal value may already be in the
            // list.
            if (dicValue.ContainsKey(newDataKey))
            {
                return false;
            }
            else if (lisValue.Contains(newData))
            {
                return false;
            }
            else
            {//插入数据
                // IndexOf finds the first equal value, so with repeated values the position comes
                // from the first one.
                int curIndex = lisValue.IndexOf(curData);
                if (curIndex < 0)
                {
                    // A missing anchor throws rather than returning false, so false from this
                    // method only means a duplicate.
                    throw new Exception("指定的插入位置处的数据“curData”不属于当前数据列表！");
                }
                else if (isAfter)
                {
                    // Example: list [A,B], anchor B with isAfter true: index 1 becomes 2, equal to
                    // Count, so C is appended to give [A,B,C].
                    curIndex += 1;

                    if (curIndex < lisValue.Count)
                        lisValue.Insert(curIndex, newData);
                    else
                        lisValue.Add(newData);
                    dicValue.Add(newDataKey, newData);

                    return true;
                }
                else
                {
                    // Inserting at the anchor's own index puts the new value before it: [A,B] with
                    // anchor B gives [A,C,B].
                    lisValue.Insert(curIndex, newData);
                    dicValue.Add(newDataKey, newData);

                    return true;
                }
            }
        }
        /// <summary>
        /// 移除数据
        /// </summary>
        protected bool Remove(TKey key)
        {
            if (dicValue.ContainsKey(key))
            {
                // The value is fetched first because the list can only be searched by value.
                TValue data = dicValue[key];

                dicValue.Remove(key);
                lisValue.Remove(data);

                return true;
            }
            else
            {
                return false;
            }
        }


        /// <summary>
        /// 可排序数据的值
        /// </summary>
        public ReadOnlyCollection<TValue> Item { get { return _item; } }

        #region IListSource 成员

        bool IListSource.ContainsListCollection
        {
            get { return true; }
        }
        IList IListSource.GetList()
        {
            // The live inner list is returned, not a copy, so changes made through it show in Item
            // but leave the dictionary untouched.
            return lisValue;
        }

        #endregion IListSource 成员


        #region 构造函数

        /// <summary>
        /// 实例化
        /// </summary>
        public DataDictionaryManager()
        {
            _item = new ReadOnlyCollection<TValue>(lisValue);
        }

        #endregion 构造函数

        /// <summary>
        /// 清除所有数据
        /// </summary>
        public void Clear()
        {
            lisValue.Clear();
            dicValue.Clear();
        }
        /// <summary>
        /// 是否包含数据
        /// </summary>
        public bool Contains(TKey key)
        {
            return dicValue.ContainsKey(key);
        }
        /// <summary>
        /// 根据键值获取数据
        /// </summary>
        public virtual TValue GetData(TKey key)
        {
            TValue value = default(TValue);

            // A missing key gives default(TValue) instead of throwing; use Contains to tell a
            // missing key from a stored default.
            if (dicValue.TryGetValue(key, out value))
                return value;
            else
                return default(TValue);
        }
        /// <summary>
        /// 移除一条数据
        /// </summary>
        public virtual bool Remove(TValue data)
        {
            // The key is held as object so that null can mark "not found".
            object key = null;
            // Linear scan; the first pair whose value Equals data decides which key is removed.
            foreach (KeyValuePair<TKey, TValue> pair in dicValue)
            {
                if (pair.Value.Equals(data))
                {
                    key = pair.Key;

                    break;
                }
            }

            if (key == null)
            {
                return false;
            }
            else
            {
                dicValue.Remove((TKey)key);
                lisValue.Remove(data);

                return true;
            }
        }
        /// <summary>
        /// 对“lisValue”和“Item”升序排序
        /// </summary>
        public void Sort()
        {
            // Uses TValue's default comparer, so List.Sort throws InvalidOperationException if
            // TValue cannot be compared.
            lisValue.Sort();
        }
        /// <summary>
        /// 使用指定比较器对“lisValue”和“Item”升序排序
        /// </summary>
        public void Sort(Comparison<TValue> comparison)
        {
            lisValue.Sort(comparison);
        }
        /// <summary>
        /// 返回当前<see cref="DataDictionaryManager&lt;TKey,TValue&gt;"/>的字符串表示
        /// </summary>
        public override string ToString()
        {
            // Example: three stored values give "Count=3".
            return "Count=" + lisValue.Count.ToString();
        }
    }
}
