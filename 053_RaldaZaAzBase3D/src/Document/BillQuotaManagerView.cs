/*
 * Presents a BillQuotaManager's bill and quota match data as editable rows, one BillQuotaMatchView
 * per condition or item of each match. Two lazily built full lists hold rows for every match, made
 * from deep clones of the manager's matches. Two active lists hold the subset for the component
 * type or group set in ConditionActiveType, and the public read-only collections wrap those active
 * lists. Insert, paste, remove, swap and clipboard methods edit the matches, keep the full and
 * active lists in step, and re-sort and renumber the active rows. Commit checks the active rows
 * for conflicting matches and then hands the whole view back to the manager through
 * AcceptViewData.
 */
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.DataEx;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Text.RegularExpressions;
namespace RaldaZa.AzBase3D.Document
{
    public class BillQuotaManagerView
    {
        /// <summary>
        /// Holds null, an AzComponentType or an AzComponentGroup; the setter rejects anything else
        /// and rebuilds the active lists from the new value.
        /// </summary>
        private object _conditionActiveType;
        private readonly BillQuotaManager _billQuotaManager;
        /// <summary>
        /// Read-only wrappers over the two active lists, created once in the constructor, so they
        /// show every later change to those lists without being rebuilt.
        /// </summary>
        private readonly ReadOnlyCollection<BillQuotaMatchView> _billConditionItem;
        private readonly ReadOnlyCollection<BillQuotaMatchView> _quotaConditionItem;
        /// <summary>
        /// Quota item rows are built only on the first read of QuotaItem; GetQuotaItemByLevelID and
        /// QueryQuotaItem return null until then, and Commit tells the manager whether they were
        /// built.
        /// </summary>
        private readonly Lazy<ReadOnlyCollection<QuotaItemDataView>> _quotaItem;
        /// <summary>
        /// Full bill rows (and, on the next line, full quota rows) for every component type, built
        /// on first use. The active rows are the same objects as rows here, so every add or remove
        /// must update both lists.
        /// </summary>
        private readonly Lazy<List<BillQuotaMatchView>> lyBillConditionData;
        private readonly Lazy<List<BillQuotaMatchView>> lyQuotaConditionData;
        /// <summary>
        /// Clipboard storage: Key holds the copied source matches and Value holds the rows built
        /// for them. The pair is readonly, so both lists are created once and only cleared and
        /// refilled.
        /// </summary>
        private readonly KeyValuePair<List<BillQuotaMatch>, List<BillQuotaMatchView>>
            clipboardConditionData = new KeyValuePair<List<BillQuotaMatch>, List<BillQuotaMatchView>>(
                new List<BillQuotaMatch>(), new List<BillQuotaMatchView>());
        /// <summary>
        /// Rows of the current ConditionActiveType, sorted by the rows' own comparison and numbered
        /// by SetConditionSerialNum; both stay empty while the active type is null.
        /// </summary>
        private readonly List<BillQuotaMatchView> lisActiveBillConditionData = new List<BillQuotaMatchView>();
        private readonly List<BillQuotaMatchView> lisActiveQuotaConditionData = new List<BillQuotaMatchView>();
        public object ConditionActiveType
        {
            get => _conditionActiveType;
            set
            {
                // Values of any other type throw before any state changes.
                if (value != null && !(value is AzComponentType) && !(value is AzComponentGroup))
                    throw new Exception("“BillQuotaManagerView.ActiveType”值类型必须为“null”、“RaldaZa.AzBase3D.AzComponentType”、“RaldaZa.AzBase3D.AzComponentGroup”三种类型之一！");

                // 验证为活动条件集合中的数据是否都是正确的
                string err;
                // The rows still active are checked before they are replaced, so switching away
                // from a view that holds two conflicting matches throws and leaves the old type
                // and rows in place.
                if (ExistConflictOnActiveCondition(out err))
                    throw new Exception(err);

                // 清空之前的活动数据
                lisActiveBillConditionData.Clear();
                lisActiveQuotaConditionData.Clear();

                // 设置为新的活动数据
                if (value is AzComponentGroup acg)
                {
                    // Reading the full lists here builds them on first use. A null value adds
                    // nothing and leaves both active lists empty, while AzComponentGroup.未定义 or
                    // AzComponentType.未定义 brings in every row.
                    lisActiveBillConditionData.AddRange(GetConditionDatas(acg, true));
                    lisActiveQuotaConditionData.AddRange(GetConditionDatas(acg, false));
                }
                else if (value is AzComponentType act)
                {
                    lisActiveBillConditionData.AddRange(GetConditionDatas(act, true));
                    lisActiveQuotaConditionData.AddRange(GetConditionDatas(act, false));
                }
                _conditionActiveType = value;
                lisActiveBillConditionData.Sort();
                lisActiveQuotaConditionData.Sort();
                // Rows of one match share a serial number; see SetConditionSerialNum.
                SetConditionSerialNum(lisActiveBillConditionData);
                SetConditionSerialNum(lisActiveQuotaConditionData);
            }
        }
        public BillQuotaManager BillQuotaManager => _billQuotaManager;
        /// <summary>
        /// Reading this builds the quota item rows that the two query methods need.
        /// </summary>
        public ReadOnlyCollection<QuotaItemDataView> QuotaItem => _quotaItem.Value;
        public ReadOnlyCollection<BillQuotaMatchView> BillConditionItem => _billConditionItem;
        public ReadOnlyCollection<BillQuotaMatchView> QuotaConditionItem => _quotaConditionItem;



        /// <summary>
        /// Only sets up fields; nothing is read from the manager until one of the lazy values is
        /// first used.
        /// </summary>
        public BillQuotaManagerView(BillQuotaManager billQuotaManager)
        {
            if (billQuotaManager == null)
                throw new Exception("构造函数参数“billQuotaManager”不能为null");

            _billQuotaManager = billQuotaManager;
            // The wrappers are built over the still-empty active lists, which are later filled and
            // cleared in place and never replaced.
            _billConditionItem = new ReadOnlyCollection<BillQuotaMatchView>(lisActiveBillConditionData);
            _quotaConditionItem = new ReadOnlyCollection<BillQuotaMatchView>(lisActiveQuotaConditionData);

            lyBillConditionData = new Lazy<List<BillQuotaMatchView>>(() =>
            {
                List<BillQuotaMatchView> lisResult = new List<BillQuotaMatchView>();
                // AzComponentType.未定义 is passed to the manager, and rows are made from DeepClone
                // of each returned match rather than from the match itself.
                BillQuotaMatch[] matchData = _billQuotaManager.GetBillQuotaMatchData(AzComponentType.未定义, true);
                foreach (BillQuotaMatch item in matchData)
                {
                    List<BillQuotaMatchView> lisView = GetMatchViewDatas(item.DeepClone(), true);
                    lisResult.AddRange(lisView);
                }
                return lisResult;
            });
            lyQuotaConditionData = new Lazy<List<BillQuotaMatchView>>(() =>
            {
                List<BillQuotaMatchView> lisResult = new List<BillQuotaMatchView>();
                BillQuotaMatch[] matchData = _billQuotaManager.GetBillQuotaMatchData(AzComponentType.未定义, false);
                foreach (BillQuotaMatch item in matchData)
                {
                    List<BillQuotaMatchView> lisView = GetMatchViewDatas(item.DeepClone(), false);
                    lisResult.AddRange(lisView);
                }
                return lisResult;
            });
            _quotaItem = new Lazy<ReadOnlyCollection<QuotaItemDataView>>(() =>
            {
                // One wrapper per manager quota item, in the manager's order.
                QuotaItemDataView[] lisResult = new QuotaItemDataView[_billQuotaManager.QuotaItem.Length];
                for (int i = 0; i < _billQuotaManager.QuotaItem.Length; i++)
                {
                    lisResult[i] = new QuotaItemDataView(_billQuotaManager.QuotaItem[i]);
                }
                return new ReadOnlyCollection<QuotaItemDataView>(lisResult);
            });
        }



        /// <summary>
        /// 提交数据视图中的修改
        /// </summary>
        public void Commit()
        {
            // 验证为活动条件集合中的数据是否都是正确的
            string err;
            // Validation runs first, so nothing is handed to the manager while two active matches
            // conflict; rows of other component types in the full lists are not checked.
            if (ExistConflictOnActiveCondition(out err))
                throw new Exception(err);

            // 让数据管理器接受数据视图内的数据
            this.BillQuotaManager.AcceptViewData(this, _quotaItem.IsValueCreated);
        }
        /// <summary>
        /// 获取指定条件数据的相邻条件数据集合（如果“viewData”的序号是a，那么此将返回序号为a的所有条件数据）
        /// <para>如果“viewData”是单元编码清单关联数据项，则返回的是单元编码清单集合条件</para>
        /// <para>如果“viewData”是工程量计算规则关联数据项，则返回的是工程量计算规则集合条件</para>
        /// </summary>
        /// <param name="viewData">需要查找的条件数据，如果包含在活动集合中，则直接查找并返回数据，否则返回新的空数组</param>
        /// <returns></returns>
        public BillQuotaMatchView[] GetConditionDatas(BillQuotaMatchView viewData)
        {
            // A row in neither active list yields an empty array rather than null.
            if (!lisActiveBillConditionData.Contains(viewData) && !lisActiveQuotaConditionData.Contains(viewData))
            {
                return new BillQuotaMatchView[0];
            }

            // The side is chosen by which active list holds the row. Rows share a SerialNum when
            // SetConditionSerialNum gave them the same match, but after InsertConditionData with
            // an item every row has its own number, so then only the row itself comes back.
            return GetConditionDatas(viewData.SerialNum, lisActiveBillConditionData.Contains(viewData));
        }
        /// <summary>
        /// 获取指定序号集合的相邻条件数据集合（如果“viewData”的序号是a，那么此将返回序号为a的所有条件数据）
        /// <para>如果“viewData”是单元编码清单关联数据项，则返回的是单元编码清单集合条件</para>
        /// <para>如果“viewData”是工程量计算规则关联数据项，则返回的是工程量计算规则集合条件</para>
        /// </summary>
        /// <param name="serialNum">序号</param>
        /// <param name="isBill">True为单元编码清单关联数据项， False表示为工程量计算规则关联数据项</param>
        /// <returns></returns>
        public BillQuotaMatchView[] GetConditionDatas(int serialNum, bool isBill)
        {
            // A linear scan; an unknown serial number gives an empty array.
            List<BillQuotaMatchView> lisData = isBill ? lisActiveBillConditionData : lisActiveQuotaConditionData;
            return (from viewData in lisData
                    where viewData.SerialNum == serialNum
                    select viewData).ToArray();
        }
        public IEnumerable<QuotaItemDataView> GetQuotaItemByLevelID(string levelId)
        {
            // Returns null, not an empty sequence, when the quota items were never loaded through
            // QuotaItem or there are none. The filter is deferred and runs on each enumeration;
            // string.Contains finds levelId anywhere in LevelId, case-sensitively.
            if (!_quotaItem.IsValueCreated || _quotaItem.Value.Count == 0)
            {
                return null;
            }
            return from viewData in _quotaItem.Value
                   where viewData.QuotaItemData.LevelId.Contains(levelId)
                   select viewData;
        }
        /// <summary>
        /// Creates a new match holding one item, billQuota, and inserts its rows next to viewData's
        /// match in the matching active list. When viewData is null the component type comes from
        /// ConditionActiveType, which must then be an AzComponentType.
        /// </summary>
        public BillQuotaMatchView InsertConditionData(BillQuotaMatchView viewData, BillQuotaBase billQuota, bool isBefore = false)
        {
            if (viewData == null && !(ConditionActiveType is AzComponentType))
                throw new Exception(string.Format("当前活动类型“{0}”无法插入新的条件数据！", ConditionActiveType));

            // The runtime type of billQuota decides between the bill and quota lists; null and
            // other BillQuotaBase types throw.
            bool isBill;
            if (billQuota is BillItemData)
                isBill = true;
            else if (billQuota is QuotaItemData)
                isBill = false;
            else
                throw new Exception("给定的参数“billQuota”为null，或不支持的类型！");

            List<BillQuotaMatchView> lisActiveData,
                                     lisData;
            if (isBill)
            {
                lisActiveData = lisActiveBillConditionData;
                lisData = lyBillConditionData.Value;
            }
            else
            {
                lisActiveData = lisActiveQuotaConditionData;
                lisData = lyQuotaConditionData.Value;
            }

            // 创建主数据
            AzComponentType componentType = (viewData == null) ? (AzComponentType)ConditionActiveType : viewData.ComponentType;
            // The new match holds only billQuota's ID and no conditions, so GetMatchViewDatas
            // yields exactly one row and lisViewData[0] exists.
            BillQuotaMatch matchData = new BillQuotaMatch(componentType);
            matchData.AddItemId(billQuota.ID);

            // 查找要插入的位置索引（跳过与“viewData”属于同一匹配条件集合的后续数据）
            int startIndex = lisActiveData.IndexOf(viewData);
            // IndexOf gives -1 when viewData is null or not in this list; then no block search
            // happens, and the new row goes to index 0 of a non-empty list or is appended to an
            // empty one.
            if (startIndex >= 0)
            {
                // Moves to the first row of viewData's match when inserting before, or to its last
                // row otherwise, so the new match is not placed inside that match's block of rows.
                while (isBefore && startIndex > 0 &&
                    lisActiveData[startIndex].BillQuotaMatch == lisActiveData[startIndex - 1].BillQuotaMatch)
                {
                    startIndex--;
                }
                while (!isBefore && startIndex + 1 < lisActiveData.Count && 
                    lisActiveData[startIndex].BillQuotaMatch == lisActiveData[startIndex + 1].BillQuotaMatch)
                {
                    startIndex++;
                }
            }

            // 利用主数据创建数据视图
            List<BillQuotaMatchView> lisViewData = GetMatchViewDatas(matchData, isBill);

            // 插入
            if (isBefore && startIndex >= 0)
                lisActiveData.InsertRange(startIndex, lisViewData);
            else
            {
                // Example: rows A,A,B with viewData on the first A. After the loops, startIndex is
                // 1, so the new row goes to index 2, between the A block and B. With viewData on
                // B, startIndex 2 is the last index and the row is appended. With isBefore on the
                // second A, startIndex drops to 0 and the row goes first.
                if (startIndex + 1 >= lisActiveData.Count)
                    lisActiveData.AddRange(lisViewData);
                else
                    lisActiveData.InsertRange(startIndex + 1, lisViewData);
            }

            // 对活动集合中的所有数据重新分配序号
            int bigSerialNum = 0; // 匹配条件集合的序号
            int serialNum = 0; // lisActiveData中数据的序号
            HashSet<BillQuotaMatch> hsIDAdded = new HashSet<BillQuotaMatch>();
            // Every active row gets its 1-based position as SerialNum, so rows of one match get
            // different numbers here, unlike in SetConditionSerialNum. OrderId is renumbered per
            // distinct match, only for rows of the inserted type. Example: P(X), Q(X), Q(X), R(Y)
            // gives serials 1,2,3,4 and OrderIds P=1, Q=2, while R keeps its own.
            foreach (BillQuotaMatchView viewItem in lisActiveData)
            {
                serialNum++;
                viewItem.SerialNum = serialNum;

                if (componentType != viewItem.ComponentType)
                    continue;
                if (hsIDAdded.Contains(viewItem.BillQuotaMatch))
                    continue;

                bigSerialNum++;
                viewItem.BillQuotaMatch.OrderId = bigSerialNum;
                hsIDAdded.Add(viewItem.BillQuotaMatch);
            }

            // 还应把插入的对象插入到全局集合中，组成整个属于构件的数据
            lisData.AddRange(lisViewData);

            // 返回插入数据中的第1个数据
            return lisViewData[0];
        }
        /// <summary>
        /// Adds one blank row to viewData's own match and returns null if viewData is in neither
        /// active list. The match itself is not changed: the row starts with no condition, and on
        /// the quota side with no item.
        /// </summary>
        public BillQuotaMatchView InsertConditionData(BillQuotaMatchView viewData, bool isBefore = false)
        {
            // 1、先搜索“viewData”是否属于单元编码清单关联数据项
            bool isBillConditionData = true;
            int index = lisActiveBillConditionData.IndexOf(viewData);
            if (index < 0)
            {
                // 2、如果“viewData”不属于单元编码清单关联数据项，则查找工程量计算规则关联数据项
                index = lisActiveQuotaConditionData.IndexOf(viewData);
                if (index >= 0)
                {
                    isBillConditionData = false;
                }
            }
            if (index < 0)
            {
                // 3、如果“viewData”既不属于单元编码清单关联数据项，
                //    也不属于工程量计算规则关联数据项，则返回空
                return null;
            }

            // 创建属于同一匹配条件集合的新条件数据
            BillQuotaMatchView newCondition = new BillQuotaMatchView(viewData.BillQuotaMatch, null, null);
            // The new row takes viewData's serial number. Bill rows also take the bill item, since
            // every bill row of a match shows the same item (see GetMatchViewDatas).
            newCondition.SerialNum = viewData.SerialNum;
            if (isBillConditionData)
            {
                newCondition.BillQuota = viewData.BillQuota;
            }

            // 获取其中一项的列表
            List<BillQuotaMatchView> lisData = isBillConditionData ? lyBillConditionData.Value : lyQuotaConditionData.Value;
            List<BillQuotaMatchView> lisActiveData = isBillConditionData ? lisActiveBillConditionData : lisActiveQuotaConditionData;

            // 插入
            if (isBefore)
            {
                lisActiveData.Insert(index, newCondition);
            }
            else
            {
                // The after case compares index with the full list's size. While the full list
                // still holds every active row, this branch is only taken when viewData is the
                // last active row, so both branches put the new row directly after viewData. No
                // sorting or renumbering is done here.
                if (index + 1 > lisData.Count - 1)
                {
                    lisActiveData.Add(newCondition);
                }
                else
                {
                    lisActiveData.Insert(index + 1, newCondition);
                }
            }
            lisData.Add(newCondition);

            return newCondition;
        }
        /// <summary>
        /// Adds a fresh deep clone of each clipboard match whose type fits ConditionActiveType to
        /// the full and active lists of the side named by isBill, whichever side the copy came
        /// from. Returns the new rows, or an empty array when there is no active type or the
        /// clipboard is empty. Each call clones again, so pasting twice gives two separate matches.
        /// </summary>
        public BillQuotaMatchView[] PasteConditionData(bool isBill)
        {
            List<BillQuotaMatchView> lisResult = new List<BillQuotaMatchView>();
            if (ConditionActiveType == null || clipboardConditionData.Key.Count == 0)
            {
                return lisResult.ToArray();
            }
            foreach (BillQuotaMatch cdm in clipboardConditionData.Key)
            {
                // An AzComponentType active value needs an exact type match; an AzComponentGroup
                // value needs cdm's type to fall in that group.
                if (ConditionActiveType is AzComponentType && (AzComponentType)ConditionActiveType != cdm.ComponentType)
                {
                    continue;
                }

                if (ConditionActiveType is AzComponentGroup &&
                    (AzComponentGroup)ConditionActiveType != ComponentMethod.GetComponentGroupByType(cdm.ComponentType))
                {
                    continue;
                }

                List<BillQuotaMatchView> lisView = GetMatchViewDatas(cdm.DeepClone(), isBill);
                lisResult.AddRange(lisView);
                if (isBill)
                {
                    lyBillConditionData.Value.AddRange(lisView);
                    lisActiveBillConditionData.AddRange(lisView);
                    // Sorting and renumbering after each match leaves the active list ordered and
                    // numbered when the loop ends.
                    lisActiveBillConditionData.Sort();
                    SetConditionSerialNum(lisActiveBillConditionData);
                }
                else
                {
                    lyQuotaConditionData.Value.AddRange(lisView);
                    lisActiveQuotaConditionData.AddRange(lisView);
                    lisActiveQuotaConditionData.Sort();
                    SetConditionSerialNum(lisActiveQuotaConditionData);
                }
            }

            return lisResult.ToArray();
        }
        /// <summary>
        /// Applies the clipboard rows to the match behind viewData instead of adding new matches,
        /// using only copied rows of viewData's component type. Returns the rows that were edited
        /// or inserted.
        /// </summary>
        public BillQuotaMatchView[] PasteConditionData(BillQuotaMatchView viewData)
        {
            List<BillQuotaMatchView> lisResult = new List<BillQuotaMatchView>();
            // Works from the clipboard rows (Value), not from the matches in Key.
            if (clipboardConditionData.Value.Count == 0)
                return lisResult.ToArray();

            foreach (BillQuotaMatchView copyData in clipboardConditionData.Value)
            {
                // 1、所复制数据的构件类型必须与粘贴数据的构件类型一致
                if (copyData.ComponentType != viewData.ComponentType)
                {
                    continue;
                }

                // 2、所复制的项目数据不在目标匹配集合中，或所复制的条件可以加入目标匹配集合
                bool bValidBillItem = copyData.BillQuota != null && !viewData.BillQuotaMatch.ItemIds.Contains(copyData.BillQuota.ID);
                bool bValidCondition = copyData.LogicExpression == null || viewData.BillQuotaMatch.ValidateCondition(copyData.LogicExpression, out string err);
                if (!(bValidBillItem || bValidCondition))
                {
                    continue;
                }

                // 3、判断粘贴目标是否属于单元编码清单关联数据项
                bool isBillData = lisActiveBillConditionData.IndexOf(viewData) >= 0;

                // 单元编码清单关联数据项只能粘贴有效的条件
                if (isBillData && !bValidCondition)
                {
                    continue;
                }

                // 4、若目标项已经有条件了，则需要插入新的条件数据，否则直接在目标项上修改
                BillQuotaMatchView newViewData;
                // A target row with no expression is edited in place. Otherwise a blank row of the
                // same match is inserted after it through InsertConditionData, so the target's
                // existing condition is kept.
                if (viewData.LogicExpression == null)
                {
                    newViewData = viewData;
                }
                else
                {
                    newViewData = InsertConditionData(viewData);
                }
                lisResult.Add(newViewData);

                // 5、工程量计算规则关联数据项匹配所复制的工程量计算规则
                if (!isBillData && bValidBillItem && copyData.BillQuota is QuotaItemData)
                    newViewData.BillQuota = copyData.BillQuota;

                // 6、最后设置条件
                if (!bValidCondition)
                    continue;

                // Reached whenever bValidCondition holds, including when the copied row had no
                // expression, in which case its operands and operator are still copied onto the
                // target.
                newViewData.LeftOperand = copyData.LeftOperand;
                newViewData.RightOperand = copyData.RightOperand;
                newViewData.Operator = copyData.Operator;
            }
            return lisResult.ToArray();
        }
        public IEnumerable<QuotaItemDataView> QueryQuotaItem(string searchString)
        {
            // Null when the quota items were never loaded through QuotaItem.
            if (!_quotaItem.IsValueCreated)
            {
                return null;
            }
            string strCondition = null;
            // Space-separated words become a regex that needs them in that order with anything
            // between; e.g. "wall brick" becomes "wall.*brick". Words are escaped, so regex
            // characters in them match literally.
            string[] lisValues = searchString.Split(' ');
            foreach (string value in lisValues)
            {
                if (String.IsNullOrEmpty(value))
                {
                    continue;
                }
                strCondition += ".*" + Regex.Escape(value);
            }
            // Only empty words, such as a blank string or runs of spaces, leave the pattern null,
            // so every quota item is returned.
            if (strCondition == null)
            {
                return _quotaItem.Value;
            }
            // Drops the leading ".*" added before the first word. The pattern is not anchored, so
            // it may match anywhere in the code or name; as called here, Regex.IsMatch is
            // case-sensitive. The query is deferred and runs on each enumeration.
            strCondition = strCondition.Substring(2);
            return
                from quotaData in _quotaItem.Value
                where Regex.IsMatch(quotaData.ItemCode, strCondition) || Regex.IsMatch(quotaData.ItemName, strCondition)
                select quotaData;
        }



        /// <summary>
        /// 刷新并更新活动集合中单元编码清单与工程量计算规则的匹配条件集合（条件数据之间的序号会重新编排）
        /// </summary>
        public void RefreshActiveView()
        {
            // Sorts with the rows' own comparison, then renumbers; empty lists are skipped.
            if (lisActiveBillConditionData.Count > 0)
            {
                lisActiveBillConditionData.Sort();
                SetConditionSerialNum(lisActiveBillConditionData);
            }
            if (lisActiveQuotaConditionData.Count > 0)
            {
                lisActiveQuotaConditionData.Sort();
                SetConditionSerialNum(lisActiveQuotaConditionData);
            }
        }
        /// <summary>
        /// 移除指定的单元编码清单或工程量计算规则匹配条件（移除后会重新编排活动集合中条件数据之间的序号，如果需要重新排序，则调用“BillQuotaManagerView.RefreshActiveView()”方法）
        /// </summary>
        /// <param name="viewData">需要移除匹配数据</param>
        /// <param name="isBill">是否为单元编码清单</param>
        /// <returns></returns>
        public bool RemoveCondition(BillQuotaMatchView viewData, bool isBill)
        {
            // 先移除“匹配条件”
            if (viewData.LogicExpression != null)
            {
                // The expression is removed from the shared match itself, not only from the row
                // list.
                viewData.BillQuotaMatch.RemoveCondition(viewData.LogicExpression);
            }

            // 在移除“BillItem”或“QuotaItem”，且当前为移除工程量规则匹配对应的工程量计算规则时，
            // 如果匹配集合中不再包含工程量计算规则，
            // 则把被移除的工程量计算规则赋给同一匹配集合中的其余第一项
            if (viewData.BillQuota != null && !isBill)
            {
                // Only quota rows give up their item; bill rows all show the match's one bill
                // item, so removing a bill row leaves the match's item IDs alone.
                BillQuotaBase quotaData = viewData.BillQuota;
                viewData.BillQuotaMatch.RemoveItemId(viewData.BillQuota.ID);
                viewData.BillQuota = null;

                // Example: a quota match with items [q1] and active rows (q1,c1),(null,c2).
                // Removing the first row empties ItemIds, so the second row is given q1. Only the
                // active quota list is searched for that other row.
                if (viewData.BillQuotaMatch.ItemIds.Count == 0)
                {
                    IEnumerable<BillQuotaMatchView> remainData = from quotaViewData in lisActiveQuotaConditionData
                                                                 where viewData.BillQuotaMatch == quotaViewData.BillQuotaMatch
                                                                 select quotaViewData;
                    foreach (BillQuotaMatchView remainViewData in remainData)
                    {
                        if (viewData == remainViewData)
                        {
                            // 不能是自己
                            continue;
                        }
                        remainViewData.BillQuota = quotaData;
                        break;
                    }
                }
            }

            // 从集合中移除条件数据
            bool bResult;
            // The row is taken out of both lists, but only a successful removal from the active
            // list renumbers it and returns true. The active list is not re-sorted here;
            // RefreshActiveView does that.
            if (isBill)
            {
                lyBillConditionData.Value.Remove(viewData);
                if (lisActiveBillConditionData.Remove(viewData))
                {
                    SetConditionSerialNum(lisActiveBillConditionData);
                    bResult = true;
                }
                else
                {
                    bResult = false;
                }
            }
            else
            {
                lyQuotaConditionData.Value.Remove(viewData);
                if (lisActiveQuotaConditionData.Remove(viewData))
                {
                    SetConditionSerialNum(lisActiveQuotaConditionData);
                    bResult = true;
                }
                else
                {
                    bResult = false;
                }
            }
            return bResult;
        }
        /// <summary>
        /// 从活动的数据集合中移除需要移除的数据
        /// </summary>
        /// <param name="isBill">单元编码清单关联数据项为true，工程量计算规则关联数据项为false</param>
        /// <param name="removeActive"></param>
        public void RemoveInvalidData(bool isBill, bool removeActive)
        {
            // removeActive picks the list to clean. Cleaning the active list also drops the
            // removed rows from the full list; cleaning the full list leaves the active list
            // holding those rows.
            List<BillQuotaMatchView> currentData;
            if (isBill)
                currentData = removeActive ? lisActiveBillConditionData : lyBillConditionData.Value;
            else
                currentData = removeActive ? lisActiveQuotaConditionData : lyQuotaConditionData.Value;

            // 索引集合中的BillQuotaMatch都是唯一的
            Dictionary<BillQuotaMatch, int> dicMatchIndex = new Dictionary<BillQuotaMatch, int>();
            // One entry per match, keyed to the serial number of its first row.
            foreach (BillQuotaMatchView item in currentData)
            {
                if (dicMatchIndex.ContainsKey(item.BillQuotaMatch)) { continue; }
                dicMatchIndex.Add(item.BillQuotaMatch, item.SerialNum);
            }

            List<KeyValuePair<BillQuotaMatch, int>> lyDataIndex = dicMatchIndex.ToList();
            HashSet<BillQuotaMatch> hsCanRemoveMatch = new HashSet<BillQuotaMatch>();

            // Each pair is tested once, earlier entry first, and the later entry of any
            // conflicting pair is marked. Example: with entries A,B,C where A conflicts with B and
            // B with C, both B and C are marked and only A remains, even if C does not conflict
            // with A.
            for (int i = 0; i < lyDataIndex.Count; i++)
            {
                for (int j = i + 1; j < lyDataIndex.Count; j++)
                {
                    if (i == j)
                    {
                        continue;
                    }
                    if (lyDataIndex[i].Key.Conflict(lyDataIndex[j].Key) == false)
                    {
                        // 能执行到此表示没有出现相互冲突的数据
                        continue;
                    }

                    // 能执行到此表示出现相互冲突的数据
                    // 把重复项只保留为最前面的一项，移除掉其余后面的重复项。
                    hsCanRemoveMatch.Add(lyDataIndex[j].Key);
                }
            }

            // 从集合中移除重复项
            foreach (BillQuotaMatchView viewData in currentData.ToArray())
            {
                // The loop runs over a copy so rows can be removed from currentData inside it;
                // every row of a marked match goes.
                if (!hsCanRemoveMatch.Contains(viewData.BillQuotaMatch))
                {
                    continue;
                }
                currentData.Remove(viewData);

                // 查看移除方式是否为移除活动集合中的数据
                if (removeActive)
                {
                    if (isBill)
                        lyBillConditionData.Value.Remove(viewData);
                    else
                        lyQuotaConditionData.Value.Remove(viewData);
                }
            }
        }



        /// <summary>
        /// Copies the matches behind the given rows. Null entries are skipped, and if nothing is
        /// left the method returns false and leaves the clipboard as it was.
        /// </summary>
        public bool SetConditionClipboardData(IEnumerable<BillQuotaMatchView> viewDatas)
        {
            HashSet<BillQuotaMatch> copyData = new HashSet<BillQuotaMatch>();
            bool isBillCopy = true;
            foreach (var viewItem in viewDatas)
            {
                if (viewItem == null)
                    continue;

                copyData.Add(viewItem.BillQuotaMatch);
                // If any one row is in the active quota list, the whole copy is built as quota
                // rows; otherwise it is built as bill rows.
                if (lisActiveQuotaConditionData.Contains(viewItem))
                    isBillCopy = false;
            }

            if (copyData.Count == 0)
                return false;

            // 设置复制时的值之前先清空之前的值
            clipboardConditionData.Key.Clear();
            clipboardConditionData.Value.Clear();
            foreach (BillQuotaMatch source in copyData)
            {
                BillQuotaMatch cdm = source.DeepClone();
                // Key keeps the source match and is cloned again at paste time; Value holds rows
                // built from a clone, as bill or quota rows according to the copied rows.
                clipboardConditionData.Key.Add(source);

                // 只保存包含条件或项目数据的条件数据
                List<BillQuotaMatchView> lisView = GetMatchViewDatas(cdm, isBillCopy);
                foreach (BillQuotaMatchView item in lisView)
                {
                    // Rows with neither an expression nor an item are left out of Value, although
                    // Key still holds every copied match.
                    if (item.LogicExpression == null && item.BillQuota == null)
                        continue;

                    clipboardConditionData.Value.Add(item);
                }
            }
            return true;
        }
        /// <summary>
        /// 交换视图中的条数
        /// </summary>
        /// <param name="viewData1">要交换的第一个数据</param>
        /// <param name="viewData2">要交换的第二个数据</param>
        public void SwapViewData(BillQuotaMatchView viewData1, BillQuotaMatchView viewData2)
        {
            // Nothing happens when the rows differ in component type, belong to the same match, or
            // are not both in the same active list.
            if (viewData1.ComponentType != viewData2.ComponentType ||
                viewData1.BillQuotaMatch == viewData2.BillQuotaMatch)
            {
                return;
            }

            List<BillQuotaMatchView> lisActiveData;
            int index = lisActiveBillConditionData.IndexOf(viewData1);
            if (index < 0)
            {
                index = lisActiveQuotaConditionData.IndexOf(viewData1);
                if (index < 0)
                {
                    return;
                }
                lisActiveData = lisActiveQuotaConditionData;
            }
            else
            {
                lisActiveData = lisActiveBillConditionData;
            }

            int index1 = lisActiveData.IndexOf(viewData2);
            if (index1 < 0)
            {
                return;
            }

            // 交换两个条件参数的序号
            int nTemp = viewData1.BillQuotaMatch.OrderId;
            // Only the two matches' OrderId values are exchanged; the active list is then
            // re-sorted with the rows' own comparison and renumbered.
            viewData1.BillQuotaMatch.OrderId = viewData2.BillQuotaMatch.OrderId;
            viewData2.BillQuotaMatch.OrderId = nTemp;

            // 刷新当前活动视图
            lisActiveData.Sort();
            SetConditionSerialNum(lisActiveData);
        }
        /// <summary>
        /// 交换视图中的条数
        /// </summary>
        /// <param name="sourceDatas">要插入的条件条数据集合</param>
        /// <param name="targetData">插入条件中的条数据</param>
        public void SwapViewData(IEnumerable<BillQuotaMatchView> sourceDatas, BillQuotaMatchView targetData)
        {
            // Moves the matches of sourceDatas to just before targetData's match among rows of
            // targetData's component type, then rewrites OrderId for those matches to follow the
            // new order. Returns without change when targetData is in neither active list.
            List<BillQuotaMatchView> lisActiveData;
            int targetIndex = lisActiveBillConditionData.IndexOf(targetData);
            if (targetIndex < 0)
            {
                targetIndex = lisActiveQuotaConditionData.IndexOf(targetData);
                if (targetIndex < 0)
                {
                    return;
                }
                lisActiveData = lisActiveQuotaConditionData;
            }
            else
            {
                lisActiveData = lisActiveBillConditionData;
            }

            List<BillQuotaMatchView> lisSameType;
            // Only rows of the target's type are reordered, so source rows of other types are
            // never found here and are ignored.
            lisSameType = (from viewData in lisActiveData
                           where viewData.ComponentType == targetData.ComponentType
                           select viewData).ToList();
            lisSameType.Sort();

            HashSet<BillQuotaMatch> hsMatch = new HashSet<BillQuotaMatch>();
            foreach (BillQuotaMatchView viewData in sourceDatas)
            {
                hsMatch.Add(viewData.BillQuotaMatch);
            }

            List<BillQuotaMatchView> lisInsertData = new List<BillQuotaMatchView>();
            foreach (BillQuotaMatchView viewData in lisSameType.ToArray())
            {
                // Rows of the target's own match are never moved, even if they are listed in
                // sourceDatas.
                if (!hsMatch.Contains(viewData.BillQuotaMatch) || viewData.BillQuotaMatch == targetData.BillQuotaMatch)
                {
                    continue;
                }
                if (lisSameType.Remove(viewData))
                {
                    lisInsertData.Add(viewData);
                }
            }

            // 查找“targetData”所在的索引
            for (int i = 0; i < lisSameType.Count; i++)
            {
                // targetIndex is reset to the first row of the target's match in the shortened
                // list, which is always found. Example: single-row matches A,B,C,D with the target
                // on C and a source on A. Removing A gives B,C,D and targetIndex 1; inserting
                // gives B,A,C,D with OrderIds B=1, A=2, C=3, D=4.
                if (lisSameType[i].BillQuotaMatch != targetData.BillQuotaMatch)
                {
                    continue;
                }
                // 能执行到此表示获取到索引
                targetIndex = i;
                break;
            }

            // 直接插入到“targetIndex”中
            lisSameType.InsertRange(targetIndex, lisInsertData);

            // 最后按照顺序重新赋值（同一匹配条件集合只编排一次序号）
            int nSerialNum = 0;
            // hsMatch is reused so that each match is numbered once, in the new order.
            hsMatch.Clear();
            foreach (BillQuotaMatchView viewData in lisSameType)
            {
                if (hsMatch.Contains(viewData.BillQuotaMatch))
                {
                    continue;
                }
                nSerialNum++;
                viewData.BillQuotaMatch.OrderId = nSerialNum;
                hsMatch.Add(viewData.BillQuotaMatch);
            }

            // 重新排序活动集合并赋值序号
            lisActiveData.Sort();
            // Re-sorting the whole active list with the rows' comparison and renumbering completes
            // the move; matches of other types keep their OrderId.
            SetConditionSerialNum(lisActiveData);
        }
        #region ### 私有方法区开始 ###
        /// <summary>
        /// 获取单元编码清单与工程量计算规则相对应的项，即获取条件匹配数据集合
        /// 过滤掉无条件、无项目数据且无关键字的数据，以及不含项目ID的匹配集合
        /// </summary>
        /// <param name="isBill">单元编码清单关联数据项为true， 工程量计算规则关联数据项为false</param>
        /// <returns></returns>
        internal BillQuotaMatch[] GetBillQuotaMatch(bool isBill)
        {
            // Returns null when that side's full list was never built.
            Lazy<List<BillQuotaMatchView>> cd = isBill ? lyBillConditionData : lyQuotaConditionData;
            if (!cd.IsValueCreated)
            {
                return null;
            }

            List<BillQuotaMatchView> lisView = cd.Value;
            HashSet<BillQuotaMatch> lisResult = new HashSet<BillQuotaMatch>();

            foreach (BillQuotaMatchView viewData in lisView)
            {
                // Blank rows are skipped. A match is counted once, and only if it still holds an
                // item ID, so a match whose rows are all blank is left out.
                if (viewData.LogicExpression == null && viewData.BillQuota == null && viewData.Keyword.Length == 0)
                {
                    continue;
                }

                if (viewData.BillQuotaMatch.ItemIds.Count > 0)
                {
                    lisResult.Add(viewData.BillQuotaMatch);
                }
            }
            return lisResult.ToArray();
        }
        /// <summary>
        /// 判断为活动条件集合中的数据是否都是正确的
        /// </summary>
        /// <param name="errMsg"></param>
        /// <returns></returns>
        private bool ExistConflictOnActiveCondition(out string errMsg)
        {
            // 1、搜索单元编码清单关联数据项集合中的条件匹配是否存在重复项
            if (CheckConditionDatasConflict(lisActiveBillConditionData, out errMsg))
                return true;

            // 2、搜索工程量计算规则关联数据项集合中的条件匹配是否存在重复项
            if (CheckConditionDatasConflict(lisActiveQuotaConditionData, out errMsg))
                return true;

            return false;
        }
        /// <summary>
        /// 检测集合中是否存在重复的条件匹配项
        /// </summary>
        /// <param name="viewDatas"></param>
        /// <param name="errMsg"></param>
        /// <returns></returns>
        private bool CheckConditionDatasConflict(IEnumerable<BillQuotaMatchView> viewDatas, out string errMsg)
        {
            // 重复条件匹配项集合
            Dictionary<BillQuotaMatch, int> bqmIndex = new Dictionary<BillQuotaMatch, int>();
            // Each match appears once, with the serial number of its first row, which the error
            // message reports.
            foreach (var data in viewDatas)
            {
                if (bqmIndex.ContainsKey(data.BillQuotaMatch))
                    continue;

                bqmIndex.Add(data.BillQuotaMatch, data.SerialNum);
            }
            List<KeyValuePair<BillQuotaMatch, int>> bqmIndexPair = bqmIndex.ToList();

            for (int i = 0; i < bqmIndexPair.Count; i++)
            {
                // All ordered pairs are tested, so Conflict is tried both ways round, and the
                // first conflicting pair ends the search. Empty or single-match input returns
                // false with an empty message.
                for (int j = 0; j < bqmIndexPair.Count; j++)
                {
                    if (i == j)
                        continue;
                    if (bqmIndexPair[i].Key.Conflict(bqmIndexPair[j].Key))
                    {
                        {
                            // 能执行到此表示出现相互冲突的数据
                            errMsg = string.Format("序号“{0}”项的数据与序号“{1}”项的数据的关键字、条件完全一致，属重复项数据，需删除或修改其中的一项！", bqmIndexPair[i].Value, bqmIndexPair[j].Value);
                            return true;
                        }
                    }
                }
            }
            errMsg = "";
            return false;
        }
        /// <summary>
        /// 获取当前构件集合关联的对应条件
        /// </summary>
        /// <param name="componentGroup">构件集合类型，如果是构件编码为所有，则返回全部集合</param>
        /// <param name="isBill">单元编码清单关联数据项为true，工程量计算规则关联数据项为false</param>
        /// <returns></returns>
        private IEnumerable<BillQuotaMatchView> GetConditionDatas(AzComponentGroup componentGroup, bool isBill)
        {
            List<BillQuotaMatchView> lisView = isBill ? lyBillConditionData.Value : lyQuotaConditionData.Value;
            // AzComponentGroup.未定义 returns the full list itself, not a copy. Other groups give a
            // deferred filter through ComponentMethod.GetComponentGroupByType, which the
            // ConditionActiveType setter copies at once with AddRange.
            if (componentGroup == AzComponentGroup.未定义)
                return lisView;

            return from viewData in lisView
                   where ComponentMethod.GetComponentGroupByType(viewData.ComponentType) == componentGroup
                   select viewData;
        }
        /// <summary>
        /// 获取当前构件类型关联的对应条件
        /// </summary>
        /// <param name="componentType">构件类型，如果是构件编码为所有，则返回全部集合</param>
        /// <param name="isBill">单元编码清单关联数据项为true， 工程量计算规则关联数据项为false</param>
        /// <returns></returns>
        private IEnumerable<BillQuotaMatchView> GetConditionDatas(AzComponentType componentType, bool isBill)
        {
            List<BillQuotaMatchView> lisData = isBill ? lyBillConditionData.Value : lyQuotaConditionData.Value;
            // AzComponentType.未定义 returns the full list itself; other types give a deferred filter
            // on the row's ComponentType.
            if (componentType == AzComponentType.未定义)
                return lisData;

            return from viewData in lisData
                   where viewData.ComponentType == componentType
                   select viewData;
        }
        /// <summary>
        /// 获取条件匹配项关联的条件数据集合
        /// </summary>
        /// <param name="billQuotaMatch"></param>
        /// <param name="isBillItem">“billQuotaMatch”的类型</param>
        /// <returns></returns>
        private List<BillQuotaMatchView> GetMatchViewDatas(BillQuotaMatch billQuotaMatch, bool isBillItem)
        {
            // Makes one row per condition or item, whichever the match has more of. Quota row i
            // takes item i and condition i where they exist; every bill row takes the bill item of
            // ItemIds[0]. Example: a quota match with items [q1,q2] and conditions [c1] gives rows
            // (q1,c1),(q2,null). A match with neither gives no rows.
            int count = Math.Max(billQuotaMatch.ConditionItem.Count, billQuotaMatch.ItemIds.Count);
            List<BillQuotaMatchView> lisResult = new List<BillQuotaMatchView>(count);
            for (int i = 0; i < count; i++)
            {
                BillQuotaBase billItem = null;
                if (isBillItem)
                    billItem = _billQuotaManager.GetBillItemById(billQuotaMatch.ItemIds[0]);
                else if (billQuotaMatch.ItemIds.Count > i)
                    billItem = _billQuotaManager.GetQuotaItemById(billQuotaMatch.ItemIds[i]);

                LogicExpression lgiExp = (billQuotaMatch.ConditionItem.Count > i) ? billQuotaMatch.ConditionItem[i] : null;
                lisResult.Add(new BillQuotaMatchView(billQuotaMatch, billItem, lgiExp));
            }
            return lisResult;
        }
        /// <summary>
        /// 给条件匹配视图集合重新编排序号
        /// </summary>
        /// <param name="viewDatas"></param>
        private void SetConditionSerialNum(IEnumerable<BillQuotaMatchView> viewDatas)
        {
            // Numbers matches 1, 2, ... in order of first appearance and gives every row its
            // match's number. For example, rows A,A,B,A get 1,1,2,1, so rows of one match share a
            // number even when they are not adjacent. Nothing is sorted here.
            int value = 0;
            Dictionary<BillQuotaMatch, int> idSerial = new Dictionary<BillQuotaMatch, int>();
            foreach (BillQuotaMatchView viewData in viewDatas)
            {
                int serial;
                if (!idSerial.TryGetValue(viewData.BillQuotaMatch, out serial))
                {
                    value++;
                    serial = value;
                    idSerial.Add(viewData.BillQuotaMatch, value);
                }
                viewData.SerialNum = serial;
            }
        }
        #endregion ### 私有方法区结束 ###
    }
}
