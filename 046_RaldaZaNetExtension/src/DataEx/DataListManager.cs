/*
 * Holds an ordered list of items with no repeats, read by callers through the read-only Item view
 * and by data binding through IListSource. Add and Insert refuse an item that is already present
 * by its Equals, and Insert places the new item next to one that already exists. Sort reorders the
 * list in place, and Item shows the new order at once.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Collections.ObjectModel;

namespace RaldaZa.NetExtension.DataEx
{
    /// <summary>
    /// 泛型列表管理器。实现自身类型列表与可排序列表类型转换
    /// </summary>
    public class DataListManager<T> : IListSource
    {
        /// <summary>
        /// Live read-only view made from lisData in the constructor; it never needs rebuilding.
        /// </summary>
        readonly ReadOnlyCollection<T> _item;

        /// <summary>
        /// 可排序数据的值
        /// </summary>
        public ReadOnlyCollection<T> Item { get { return _item; } }


        #region IListSource 成员

        bool IListSource.ContainsListCollection
        {
            get { return false; }
        }
        IList IListSource.GetList()
        {
            // The inner list itself is returned, so edits made through it appear in Item.
            return lisData;
        }

        #endregion IListSource 成员


        #region 构造函数


        readonly List<T> lisData = new List<T>();

        /// <summary>
        /// 实例化
        /// </summary>
        public DataListManager()
        {
            _item = lisData.AsReadOnly();
        }

        #endregion 构造函数

        /// <summary>
        /// 添加数据
        /// </summary>
        /// <param name="data"></param>
        /// <returns>若添加成功，则返回true，否则返回false</returns>
        public virtual bool Add(T data)
        {
            // The duplicate check walks the whole list by the item's equality, so each Add costs
            // time in proportion to Count.
            if (lisData.Contains(data))
            {
                return false;
            }
            else
            {
                lisData.Add(data);

                return true;
            }
        }
        /// <summary>
        /// 清除所有数据
        /// </summary>
        public virtual void Clear()
        {
            lisData.Clear();
        }
        /// <summary>
        /// 将新数据插入指定数据的互补位置
        /// </summary>
        /// <param name="curData">指定数据</param>
        /// <param name="newData">新数据</param>
        /// <param name="isAfter">true表示插入指定数据之后，否则反之</param>
        public virtual bool Insert(T curData, T newData, bool isAfter = false)
        {
            if (lisData.Contains(newData))
            {
                return false;
            }
            else
            {//插入数据
                int curIndex = lisData.IndexOf(curData);
                if (curIndex < 0)
                {
                    // A missing anchor throws instead of returning false; false only means newData
                    // was already present.
                    throw new Exception("指定的插入位置处的数据“curData”不属于当前数据列表！");
                }
                else if (isAfter)
                {
                    // Example: [A,B], Insert(B, C, true): index 1 becomes 2, equal to Count, so C
                    // is appended: [A,B,C].
                    curIndex += 1;

                    if (curIndex < lisData.Count)
                        lisData.Insert(curIndex, newData);
                    else
                        lisData.Add(newData);

                    return true;
                }
                else
                {
                    // With isAfter false the new item takes the anchor's index: [A,B] with anchor
                    // B gives [A,C,B].
                    lisData.Insert(curIndex, newData);

                    return true;
                }
            }
        }
        /// <summary>
        /// 移除一条数据
        /// </summary>
        public virtual bool Remove(T data)
        {
            // Removes the first equal item; false if none is found.
            return lisData.Remove(data);
        }
        /// <summary>
        /// 对“lisData”和“Item”升序排序
        /// </summary>
        public void Sort()
        {
            // Default comparer; List.Sort throws InvalidOperationException if T cannot be
            // compared.
            lisData.Sort();
        }
        /// <summary>
        /// 使用指定比较器对“lisData”和“Item”升序排序
        /// </summary>
        public void Sort(Comparison<T> comparison)
        {
            lisData.Sort(comparison);
        }
        /// <summary>
        /// 返回当前<see cref="DataListManager&lt;T&gt;"/>的字符串表示
        /// </summary>
        public override string ToString()
        {
            // List<T>.ToString gives the list's type name, not its items.
            return lisData.ToString();
        }
    }
}
