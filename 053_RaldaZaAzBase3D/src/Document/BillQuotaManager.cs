/*
 * Keeps one bill catalogue and one quota catalogue from an ISqlDB and matches components to their
 * items. Each catalogue is chosen by a tag that names a province and a year. Setting BillTag or
 * QuotaTag parses the tag, loads that side's items into an array and an id dictionary, and raises
 * the matching changed event; an empty tag clears that side. Matching first looks up a stored
 * property-id mapping and otherwise walks the sorted condition list for the component type, taking
 * the first condition whose IsMatch succeeds. Conditions change through AddMatchData,
 * RemoveMatchData or AcceptViewData, and CommitDataToDB writes them and the quota name formats
 * back in one transaction.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using RaldaZa.AzBase3D.Component;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.DataEx;
using RaldaZa.NetExtension.Interface;

namespace RaldaZa.AzBase3D.Document
{
    /// <summary>
    /// The bill side and the quota side each keep their own province, year, tag, item array, id
    /// dictionary, mapping and condition lists. Apart from AcceptViewData and CommitDataToDB, which
    /// handle both, each method works on one side, chosen by its name or by an isBill flag.
    /// </summary>
    public class BillQuotaManager
    {
        /// <summary>
        /// A year of 0 or a province of Province.未定义 marks a side with no catalogue chosen; in that
        /// case the tag getter returns an empty string.
        /// </summary>
        private ushort _billYear = 0;
        private ushort _quotaYear = 0;
        private Province _billProvince = Province.未定义;
        private Province _quotaProvince = Province.未定义;
        /// <summary>
        /// When this stays empty, the tag getter builds the tag text from the province and year
        /// instead.
        /// </summary>
        private string _billTag = string.Empty;
        private string _quotaTag = string.Empty;
        /// <summary>
        /// Null until a bill tag loads items, and an empty array after ClearBillData; QuerBillItem
        /// returns null only in the first state, while GetBillItemByLevleId returns null in both.
        /// </summary>
        private BillItemData[] _billItem;
        private QuotaItemData[] _quotaItem;
        /// <summary>
        /// Property id to one bill item id. MatchBillItem consults it before any condition, and
        /// WriteBillQuotaMatch drops entries whose item id is 0.
        /// </summary>
        private Dictionary<Int32, Int32> dicBillMatchMapping = new Dictionary<int, int>();
        /// <summary>
        /// Property id to several quota item ids, parsed from a comma list such as "12,15" into
        /// [12, 15].
        /// </summary>
        private Dictionary<Int32, Int32[]> dicQuotaMatchMapping = new Dictionary<int, int[]>();
        /// <summary>
        /// Bill items keyed by ID, rebuilt by LoadBillItem. The match methods index it directly, so
        /// a matched id that is not loaded throws KeyNotFoundException.
        /// </summary>
        private Dictionary<Int32, BillItemData> dicBillItem = new Dictionary<int, BillItemData>();
        private Dictionary<Int32, QuotaItemData> dicQuotaItem = new Dictionary<int, QuotaItemData>();
        /// <summary>
        /// Conditions per component type, kept sorted by BillQuotaMatch's own ordering so that the
        /// first entry whose IsMatch succeeds wins. These readonly dictionaries are cleared and
        /// refilled, never replaced.
        /// </summary>
        private readonly Dictionary<AzComponentType, List<BillQuotaMatch>> dicBillCondition = new Dictionary<AzComponentType, List<BillQuotaMatch>>();
        private readonly Dictionary<AzComponentType, List<BillQuotaMatch>> dicQuotaCondition = new Dictionary<AzComponentType, List<BillQuotaMatch>>();
        /// <summary>
        /// Set only by AcceptViewData; CommitDataToDB writes nothing unless at least one of these
        /// flags is set.
        /// </summary>
        private bool commitCondition = false;
        private bool commitQuotaItemNameFormat = false;
        /// <summary>
        /// When null the manager counts as empty: tags still parse, but no items load,
        /// CommitDataToDB does nothing and the tree loaders leave the tree cleared.
        /// </summary>
        private readonly ISqlDB sqlDB;

        /// <summary>
        /// Raised after a bill tag has been parsed and its items loaded, or after an empty tag has
        /// cleared the bill side; a value the pattern rejects raises nothing.
        /// </summary>
        public event EventHandler BillTagChanged;

        public event EventHandler QuotaTagChanged;

        public Province BillProvince
        {
            get { return _billProvince; }
        }

        public ushort BillYear
        {
            get { return _billYear; }
        }

        public Boolean IsEmpty
        {
            get { return sqlDB == null; }
        }

        public Province QuotaProvince
        {
            get { return _quotaProvince; }
        }

        public ushort QuotaYear
        {
            get { return _quotaYear; }
        }

        /// <summary>
        /// Only stores the database; nothing is loaded until a tag is set.
        /// </summary>
        public BillQuotaManager(ISqlDB sqlDB)
        {
            this.sqlDB = sqlDB;
        }

        #region "属性"

        public String BillTag
        {
            // With no stored tag, the text is rebuilt from province and year: province P with year
            // 2013 gives "P(2013)". If either part is unset, the result is an empty string.
            get
            {
                if (String.IsNullOrEmpty(_billTag))
                {
                    if (_billProvince == Province.未定义 || _billYear == 0)
                        return "";
                    else
                        return _billProvince.ToString() + "(" + _billYear + ")";
                }
                else
                    return _billTag;
            }
            set
            {
                // Trim throws on null, so null is not a valid value. Surrounding spaces are
                // ignored, so " P(2013) " equals a stored "P(2013)" and returns early.
                value = value.Trim();
                if (_billTag == value)
                    return;

                // A blank value clears the bill items, mapping and conditions, and still raises
                // BillTagChanged.
                if (String.IsNullOrEmpty(value))
                {
                    this.ClearBillData();
                    if (BillTagChanged != null)
                        BillTagChanged(this, new EventArgs());
                }
                else
                {
                    // Group A must contain a Province name, and group B must convert to a UInt16,
                    // or Convert throws. GetProvince writes straight into _billProvince through
                    // its out parameter before the check. A value that fails the pattern match
                    // changes nothing.
                    Match m = AzRegex.RgxBillQuota1.Match(value);
                    if (m.Success && GetProvince(m.Groups["A"].Value, out _billProvince) != Province.未定义)
                    {
                        _billTag = value;
                        _billYear = Convert.ToUInt16(m.Groups["B"].Value);
                        // Without a database, the tag, province and year are still stored, but no
                        // items load.
                        if (sqlDB != null)
                        {
                            LoadBillItem();
                        }
                        if (BillTagChanged != null)
                            BillTagChanged(this, new EventArgs());
                    }
                }
            }
        }

        public String QuotaTag
        {
            get
            {
                if (String.IsNullOrEmpty(_quotaTag))
                {
                    if (QuotaYear == 0 || QuotaProvince == Province.未定义)
                        return "";
                    else
                        return _quotaProvince.ToString() + "(" + _quotaYear + ")";
                }
                else
                    return _quotaTag;
            }
            set
            {
                value = value.Trim();
                // Unlike the bill setter, this compares against the QuotaTag property, so a value
                // equal to the tag rebuilt from province and year also returns early.
                if (this.QuotaTag == value)
                    return;

                if (String.IsNullOrEmpty(value))
                {
                    this.ClearQuotaData();
                    if (this.QuotaTagChanged != null)
                        this.QuotaTagChanged(this, new EventArgs());
                }
                else
                {
                    // Group A picks the province through GetProvince and group B is the year. A
                    // value the pattern rejects changes nothing and raises no event.
                    Match m = AzRegex.RgxBillQuota1.Match(value);
                    if (m.Success && GetProvince(m.Groups["A"].Value, out _quotaProvince) != Province.未定义)
                    {
                        this._quotaTag = value;
                        this._quotaYear = Convert.ToUInt16(m.Groups["B"].Value);
                        if (this.sqlDB != null)
                        {
                            LoadQuotaItem();
                        }
                        if (this.QuotaTagChanged != null)
                            this.QuotaTagChanged(this, new EventArgs());
                    }
                }
            }
        }

        public BillItemData[] BillItem
        {
            get { return _billItem; }
        }

        public QuotaItemData[] QuotaItem
        {
            get { return _quotaItem; }
        }

        /// <summary>
        /// The same instance as sqlDB; the write methods use either name for it.
        /// </summary>
        public ISqlDB SysDB
        {
            get { return sqlDB; }
        }

        #endregion

        #region "公共方法"

        /// <summary>
        /// Appends to the end of the type's list and creates the list on first use. Duplicates are
        /// allowed, and the list is not re-sorted, so a new condition is tried after all existing
        /// ones of its type until a sort runs again. This does not set commitCondition.
        /// </summary>
        public void AddMatchData(AzComponentType componentType, BillQuotaMatch matchData, Boolean isBill)
        {
            List<BillQuotaMatch> listMatchData;
            Dictionary<AzComponentType, List<BillQuotaMatch>> dicCondition = isBill ? dicBillCondition : dicQuotaCondition;
            if (!dicCondition.TryGetValue(componentType, out listMatchData))
            {
                listMatchData = new List<BillQuotaMatch>();
                dicCondition.Add(componentType, listMatchData);
            }
            listMatchData.Add(matchData);
        }

        /// <summary>
        /// Scans the Province names in declaration order and takes the first one found anywhere in
        /// strValue as a substring. When no name is found, the result is Province.全国. The value is
        /// both returned and written to the out parameter.
        /// </summary>
        private Province GetProvince(String strValue, out Province tmpProvince)
        {
            tmpProvince = Province.全国;
            foreach (String strItem in Enum.GetNames(typeof(Province)))
            {
                if (strValue.Contains(strItem))
                {
                    Enum.TryParse(strItem, out tmpProvince);
                    break;
                }
            }
            return tmpProvince;
        }

        /// <summary>
        /// Rewrites both condition tables before the name formats, all inside one transaction
        /// opened on SysDB.
        /// </summary>
        public void CommitDataToDB()
        {
            if (sqlDB == null)
                return;

            if (!(commitCondition || commitQuotaItemNameFormat))
                return;

            SysDB.BeginTransaction();

            if (commitCondition)
            {
                this.WriteBillQuotaCondition(true);
                this.WriteBillQuotaCondition(false);
            }
            if (commitQuotaItemNameFormat)
            {
                this.WriteQuotaItemNameFormat();
            }

            SysDB.CommitTransaction();
        }

        /// <summary>
        /// Returns null when no bill items are loaded. LevelId is tested by substring, so levelId
        /// "01" matches "0102" and also "1001". The filter runs each time the result is enumerated.
        /// </summary>
        public IEnumerable<BillItemData> GetBillItemByLevleId(String levelId)
        {
            if (_billItem == null || _billItem.Length == 0)
                return null;

            return from billData in _billItem
                   where billData.LevelId.Contains(levelId)
                   select billData;
        }

        /// <summary>
        /// AzComponentType.未定义 stands for every type, and those lists are concatenated in
        /// dictionary order. An unknown type gives an empty array, never null. The array is new,
        /// but its elements are the stored BillQuotaMatch objects, so editing them edits the
        /// manager's conditions.
        /// </summary>
        public BillQuotaMatch[] GetBillQuotaMatchData(AzComponentType componentType, Boolean isBill)
        {
            Dictionary<AzComponentType, List<BillQuotaMatch>> dicCondition = isBill ? dicBillCondition : dicQuotaCondition;
            if (componentType == AzComponentType.未定义)
            {
                List<BillQuotaMatch> list = new List<BillQuotaMatch>(100);
                foreach (var item in dicCondition)
                {
                    list.AddRange(item.Value);
                }
                return list.ToArray();
            }

            List<BillQuotaMatch> matchData;
            if (dicCondition.TryGetValue(componentType, out matchData))
                return matchData.ToArray();
            else
                return new BillQuotaMatch[0];
        }

        /// <summary>
        /// Expands the group into its component types through ComponentMethod.GetComponentTypes and
        /// concatenates each type's conditions in that order. The undefined group falls back to all
        /// conditions.
        /// </summary>
        public BillQuotaMatch[] GetBillQuotaMatchData(AzComponentGroup componentGroup, Boolean isBill)
        {
            if (componentGroup == AzComponentGroup.未定义)
                return GetBillQuotaMatchData(AzComponentType.未定义, isBill);

            List<BillQuotaMatch> listMath = new List<BillQuotaMatch>(100);
            AzComponentType[] arrType = ComponentMethod.GetComponentTypes(componentGroup);
            foreach (AzComponentType type in arrType)
            {
                listMath.AddRange(GetBillQuotaMatchData(type, isBill));
            }

            return listMath.ToArray();
        }

        /// <summary>
        /// Returns null when no quota items are loaded; otherwise it filters by substring on
        /// LevelId, as the bill version does.
        /// </summary>
        public IEnumerable<QuotaItemData> GetQuotaItemByLevelId(String levelId)
        {
            if (_quotaItem == null || _quotaItem.Length == 0)
                return null;

            return from quotaData in _quotaItem
                   where quotaData.LevelId.Contains(levelId)
                   select quotaData;
        }

        /// <summary>
        /// Returns null only when no bill items have ever been loaded. After a clear the array is
        /// empty, so the result is an empty sequence.
        /// </summary>
        public IEnumerable<BillItemData> QuerBillItem(String searchString)
        {
            if (_billItem == null)
                return null;

            // "(松林|插座)-(-5-)+5"
            String strCondition = null;
            String[] arrStr = searchString.Split(' ');
            foreach (String str in arrStr)
            {
                if (String.IsNullOrEmpty(str)) continue;
                strCondition += ".*" + Regex.Escape(str);
            }
            // Each non-blank word becomes ".*word", so "a b" builds ".*a.*b" and Substring(2)
            // drops the leading ".*" to give "a.*b". The words are escaped and matched as plain
            // text. A search string with no words gives an empty pattern that matches every item.
            strCondition = strCondition == null ? "" : strCondition.Substring(2);

            // An item is kept when the pattern matches either its code or its name. Matching is
            // case-sensitive and unanchored, so "a.*b" also finds "xa1b".
            return from billData in _billItem
                   where System.Text.RegularExpressions.Regex.IsMatch(billData.ItemCode, strCondition) ||
                   System.Text.RegularExpressions.Regex.IsMatch(billData.ItemName, strCondition)
                   select billData;
        }

        /// <summary>
        /// Searches quota items by code or name in the same way as QuerBillItem; it returns null
        /// only before any quota items have loaded.
        /// </summary>
        public IEnumerable<QuotaItemData> QueryQuotaItem(String searchString)
        {
            if (_quotaItem == null)
                return null;

            // "(松林|插座)-(-5-)+5"
            String strCondition = null;
            String[] arrStr = searchString.Split(' ');
            foreach (String str in arrStr)
            {
                if (String.IsNullOrEmpty(str)) continue;
                strCondition += ".*" + Regex.Escape(str);
            }
            // Same pattern build as in QuerBillItem: "a b" becomes "a.*b". The words are escaped,
            // and a blank search string gives an empty pattern that matches every item.
            strCondition = strCondition == null ? "" : strCondition.Substring(2);

            return from quotaData in _quotaItem
                   where System.Text.RegularExpressions.Regex.IsMatch(quotaData.ItemCode, strCondition) ||
                   System.Text.RegularExpressions.Regex.IsMatch(quotaData.ItemName, strCondition) 
                   select quotaData;
        }

        /// <summary>
        /// Returns null for an unknown id instead of throwing, unlike the direct dictionary
        /// indexing in the match methods.
        /// </summary>
        public BillItemData GetBillItemById(Int32 billItemId)
        {
            BillItemData billData = null;
            if (dicBillItem.TryGetValue(billItemId, out billData))
                return billData;
            return null;
        }

        public QuotaItemData GetQuotaItemById(Int32 quotaItemId)
        {
            QuotaItemData quotaData = null;
            if (dicQuotaItem.TryGetValue(quotaItemId, out quotaData))
                return quotaData;
            return null;
        }

        /// <summary>
        /// The tree is cleared first, so it stays empty when no bill tag is set or there is no
        /// database. Each node is keyed by its row ID, which LoadChildList uses as the parent
        /// filter for the next level.
        /// </summary>
        public void LoadBillList(TreeView tvwList)
        {
            tvwList.Nodes.Clear();
            if (String.IsNullOrEmpty(BillTag) || this.sqlDB == null)
                return;

            tvwList.BeginUpdate();

            DataTable dtBillList = sqlDB.ExecuteQuerySQL("Select * From QD_ML");
            // Rows with PID 0 are the roots. At least one must exist, because the first root node
            // is expanded and selected afterwards.
            DataRow[] drFirstChlid = dtBillList.Select("PID=0");
            foreach (DataRow dr in drFirstChlid)
            {
                LoadChildList(tvwList.Nodes.Add(dr["ID"].ToString(), dr["MC"].ToString()), ref dtBillList);
            }
            tvwList.Nodes[0].Expand();
            tvwList.SelectedNode = tvwList.Nodes[0];

            dtBillList.Dispose();

            tvwList.EndUpdate();
        }

        public void LoadQuotaList(TreeView tvwList)
        {
            tvwList.Nodes.Clear();
            if (String.IsNullOrEmpty(QuotaTag) || this.sqlDB == null)
                return;

            tvwList.BeginUpdate();

            DataTable dtQuotaList = sqlDB.ExecuteQuerySQL("Select * From DE_ML");
            // Unlike the bill tree, any PID of 0 or below marks a root here. As there, at least
            // one root row must exist.
            DataRow[] drFirstChlid = dtQuotaList.Select("PID<=0");
            foreach (DataRow dr in drFirstChlid)
            {
                LoadChildList(tvwList.Nodes.Add(dr["ID"].ToString(), dr["MC"].ToString()), ref dtQuotaList);
            }
            tvwList.Nodes[0].Expand();
            tvwList.SelectedNode = tvwList.Nodes[0];

            dtQuotaList.Dispose();

            tvwList.EndUpdate();
        }

        /// <summary>
        /// A stored mapping for propertyId wins over all conditions. Otherwise the conditions of
        /// the component's type are tried in list order, and the first whose IsMatch succeeds
        /// supplies its first item id, so that condition must hold at least one id. Null means
        /// neither step produced an item.
        /// </summary>
        public BillItemData MatchBillItem(AzComponent component, Int32 propertyId)
        {
            Int32 billItemId;
            if (dicBillMatchMapping.TryGetValue(propertyId, out billItemId))
            {
                return dicBillItem[billItemId];
            }
            else
            {
                List<BillQuotaMatch> list;
                if (dicBillCondition.TryGetValue(component.ComponentType, out list))
                {
                    foreach (BillQuotaMatch item in list)
                    {
                        if (!item.IsMatch(component)) continue;
                        return dicBillItem[item.ItemIds[0]];
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Follows the same lookup order as the component overload, keyed by sumConditionData.ID
        /// instead of a property id.
        /// </summary>
        public BillItemData MatchBillItem(SumConditionMatch sumConditionData)
        {
            Int32 billItemId;
            if (dicBillMatchMapping.TryGetValue(sumConditionData.ID, out billItemId))
            {
                return dicBillItem[billItemId];
            }
            else
            {
                List<BillQuotaMatch> list;
                if (dicBillCondition.TryGetValue(sumConditionData.ComponentType, out list))
                {
                    foreach (BillQuotaMatch item in list)
                    {
                        if (!item.IsMatch(sumConditionData)) continue;
                        return dicBillItem[item.ItemIds[0]];
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Resolves quota ids in the same order as MatchBillItem but keeps every id of the chosen
        /// mapping or condition. When nothing is found the result is an empty array, not null.
        /// Every id must be present in dicQuotaItem.
        /// </summary>
        public QuotaItemData[] MatchQuotaItem(AzComponent componentData, Int32 propertyId)
        {
            Int32[] arrId = null;
            if (dicQuotaMatchMapping.TryGetValue(propertyId, out arrId))
            {
                arrId = dicQuotaMatchMapping[propertyId];
            }
            else if (dicQuotaCondition.ContainsKey(componentData.ComponentType))
            {
                List<BillQuotaMatch> list = dicQuotaCondition[componentData.ComponentType];
                foreach (BillQuotaMatch item in list)
                {
                    if (!item.IsMatch(componentData)) continue;
                    arrId = item.ItemIds.ToArray();
                    break;
                }
            }
            if (arrId == null || arrId.Length == 0)
                return new QuotaItemData[0];

            // The items keep the order of the ids: [12, 15] gives item 12 and then item 15.
            QuotaItemData[] arrQuotaData = new QuotaItemData[arrId.Length];
            for (Int32 i = 0; i <= arrId.Length - 1; i++)
            {
                arrQuotaData[i] = dicQuotaItem[arrId[i]];
            }
            return arrQuotaData;
        }

        /// <summary>
        /// TryGetValue leaves arrId null on a miss, so a miss with no conditions for the type ends
        /// in the empty result below.
        /// </summary>
        public QuotaItemData[] MatchQuotaItem(SumConditionMatch sumConditionData)
        {
            Int32[] arrId;
            if (!dicQuotaMatchMapping.TryGetValue(sumConditionData.ID, out arrId) && dicQuotaCondition.ContainsKey(sumConditionData.ComponentType))
            {
                List<BillQuotaMatch> list = dicQuotaCondition[sumConditionData.ComponentType];
                foreach (BillQuotaMatch item in list)
                {
                    if (!item.IsMatch(sumConditionData)) continue;
                    arrId = item.ItemIds.ToArray();
                    break;
                }
            }
            if (arrId == null || arrId.Length == 0)
                return new QuotaItemData[0];

            QuotaItemData[] arrQuotaData = new QuotaItemData[arrId.Length];
            for (Int32 i = 0; i <= arrId.Length - 1; i++)
            {
                arrQuotaData[i] = dicQuotaItem[arrId[i]];
            }
            return arrQuotaData;
        }

        /// <summary>
        /// Removes the first entry equal to matchData under its Equals and drops the type's key
        /// once the list is empty. Returns false when the type has no list or the entry is absent.
        /// Like AddMatchData, this does not set commitCondition.
        /// </summary>
        public Boolean RemoveMatchData(AzComponentType componentType, BillQuotaMatch matchData, Boolean isBill)
        {
            List<BillQuotaMatch> listMatchData;

            Dictionary<AzComponentType, List<BillQuotaMatch>> dicCondition = isBill ? dicBillCondition : dicQuotaCondition;
            if (dicCondition.TryGetValue(componentType, out listMatchData))
            {
                Boolean result = listMatchData.Remove(matchData);
                if (listMatchData.Count == 0)
                    dicCondition.Remove(componentType);
                return result;
            }
            return false;
        }

        /// <summary>
        /// Replaces the quota name formats of the current quota catalogue from a tab-separated file
        /// whose lines hold code (BH), pattern and replace format. Every row of the table is reset
        /// first, so codes absent from the file end up with no format.
        /// </summary>
        public void ImportQuotaItemFormatData(String fileName)
        {
            SysDB.BeginTransaction();

            // Stored patterns are reused when the text matches. The Regex column must hold
            // distinct values, because Dictionary.Add throws on a repeat.
            Int32 maxRgxID = 0;
            Int32 currRgxID = 0;
            Dictionary<String, Int32> dicRegex = new Dictionary<string, int>();

            DataTable dt = SysDB.ExecuteQuerySQL("Select * From Regex_DE_XM Order By ID");
            foreach (DataRow dr in dt.Rows)
            {
                currRgxID = Convert.ToInt32(dr["ID"]);
                if (maxRgxID < currRgxID) maxRgxID = currRgxID;
                dicRegex.Add(dr["Regex"].ToString(), currRgxID);
            }

            // 更新匹配格式
            String tableName = String.Format("DE_{0}_XM", this.GetProvinceAbbreviation(this.QuotaProvince.ToString()) + this.QuotaYear);
            SysDB.ExecuteNonQuerySQL(String.Format("Update {0} Set ReplaceFormat=null,RgxID=null", tableName), false);

            String strUpdateSQL = String.Format("Update {0} Set ReplaceFormat=?,RgxID=? Where BH=?", tableName);
            String[] arrLine = System.IO.File.ReadAllLines(fileName);
            foreach (String item in arrLine)
            {
                String[] subItems = item.Split('\t');
                // A line must split into exactly three fields, so "c\tp\tf" is used and "c\tp" is
                // skipped. A line with an empty code, or with both pattern and format empty, is
                // skipped too.
                if (subItems.Length != 3) continue;
                if (String.IsNullOrEmpty(subItems[0])) continue;
                if (String.IsNullOrEmpty(subItems[1]) && String.IsNullOrEmpty(subItems[2])) continue;

                // 是否存在匹配正则
                Object oRegexId;
                // An empty pattern is stored as NULL. An unseen pattern takes the next id: with a
                // largest id of 7 it becomes 8, and it is inserted before the update that refers
                // to it.
                if (String.IsNullOrEmpty(subItems[1]))
                {
                    oRegexId = DBNull.Value;
                }
                else
                {
                    if (!dicRegex.TryGetValue(subItems[1], out currRgxID))
                    {
                        maxRgxID++;
                        currRgxID = maxRgxID;
                        dicRegex.Add(subItems[1], maxRgxID);
                        SysDB.ExecuteNonQuerySQL("Insert Into Regex_DE_XM(ID,Regex) Values(?,?)", false,
                            maxRgxID, subItems[1]);
                    }
                    oRegexId = currRgxID;
                }
                Object oFormat;
                if (String.IsNullOrEmpty(subItems[2]))
                    oFormat = DBNull.Value;
                else
                    oFormat = subItems[2];

                // 更新匹配格式
                SysDB.ExecuteNonQuerySQL(strUpdateSQL, false, oFormat, oRegexId, subItems[0]);
            }

            // The transaction is committed only after every line has been written.
            SysDB.CommitTransaction();
        }

        #endregion

        #region "内部方法"

        /// <summary> 接收管理器编辑界面的数据
        /// </summary>
        internal void AcceptViewData(BillQuotaManagerView managerView, Boolean commitQuotaFormat)
        {
            // The view must wrap this same manager instance. A null array from GetBillQuotaMatch
            // leaves that side's conditions as they are. A non-null array, even an empty one,
            // replaces them completely and marks conditions for commit.
            if (!managerView.BillQuotaManager.Equals(this))
                throw new Exception("参数“managerView”所映射的管理器与当前管理器不一致！");

            List<BillQuotaMatch> list;
            BillQuotaMatch[] arrMatch = managerView.GetBillQuotaMatch(true);
            if (arrMatch != null)
            {
                commitCondition = true;
                dicBillCondition.Clear();
                foreach (BillQuotaMatch item in arrMatch)
                {
                    if (!dicBillCondition.TryGetValue(item.ComponentType, out list))
                    {
                        list = new List<BillQuotaMatch>();
                        dicBillCondition.Add(item.ComponentType, list);
                    }
                    list.Add(item);
                }
                foreach (var item in dicBillCondition)
                {
                    // This sort restores match priority after edits, since AddMatchData and the
                    // view only append.
                    item.Value.Sort();
                }
            }

            BillQuotaMatch[] arrMatch1 = managerView.GetBillQuotaMatch(false);
            if (arrMatch1 != null)
            {
                commitCondition = true;
                dicQuotaCondition.Clear();
                foreach (BillQuotaMatch item in arrMatch1)
                {
                    if (!dicQuotaCondition.TryGetValue(item.ComponentType, out list))
                    {
                        list = new List<BillQuotaMatch>();
                        dicQuotaCondition.Add(item.ComponentType, list);
                    }
                    list.Add(item);
                }
                foreach (var item in dicQuotaCondition)
                {
                    item.Value.Sort();
                }
            }

            if (commitQuotaFormat)
            {
                this.commitQuotaItemNameFormat = true;
                foreach (QuotaItemDataView quotaView in managerView.QuotaItem)
                {
                    // Empty texts become null, so an unset value compares equal to a stored null.
                    // new Regex throws on an invalid pattern.
                    String strReplFmt = String.IsNullOrEmpty(quotaView.ReplaceFormat) ? null : quotaView.ReplaceFormat;
                    Regex regey = String.IsNullOrEmpty(quotaView.RegexItemName) ? null : new Regex(quotaView.RegexItemName);

                    // Regex has no equality operator, so this compares references: any non-null
                    // pattern counts as changed and SetItemFormatData runs.
                    if (strReplFmt != quotaView.QuotaItemData.ReplaceFormat || quotaView.QuotaItemData.RegexItemName != regey)
                        quotaView.QuotaItemData.SetItemFormatData(strReplFmt, regey);
                }
            }
        }

        #endregion

        #region "私有方法"

        /// <summary>
        /// Resets the bill side to an empty array, province 未定义 and year 0, and empties the
        /// mapping, item and condition dictionaries. After this MatchBillItem returns null and
        /// QuerBillItem returns an empty sequence.
        /// </summary>
        private void ClearBillData()
        {
            _billItem = new BillItemData[0];
            _billYear = 0;
            _billProvince = Province.未定义;

            dicBillMatchMapping.Clear();
            dicBillItem.Clear();
            dicBillCondition.Clear();
        }

        /// <summary>
        /// The quota counterpart of ClearBillData. Afterwards MatchQuotaItem returns an empty
        /// array.
        /// </summary>
        private void ClearQuotaData()
        {
            _quotaItem = new QuotaItemData[0];
            _quotaYear = 0;
            _quotaProvince = Province.未定义;

            dicQuotaMatchMapping.Clear();
            dicQuotaItem.Clear();
            dicQuotaCondition.Clear();
        }

        /// <summary>
        /// Returns the ID from the first Province_List row whose Name equals provinceName exactly.
        /// With no such row, Rows[0] throws.
        /// </summary>
        private Int32 GetProvinceId(String provinceName)
        {
            Int32 value = Convert.ToInt32(null);

            DataTable dtValue = sqlDB.ExecuteQuerySQL(String.Format("Select ID From Province_List Where Name='{0}'", provinceName));
            value = Convert.ToInt32(dtValue.Rows[0][0]);
            dtValue.Dispose();

            return value;
        }

        /// <summary>
        /// Returns the Abbreviation text from the first matching Province_List row. With no such
        /// row, Rows[0] throws.
        /// </summary>
        private String GetProvinceAbbreviation(String provinceName)
        {
            String value = null;

            DataTable dtValue = sqlDB.ExecuteQuerySQL(String.Format("Select Abbreviation From Province_List Where Name='{0}'", provinceName));
            value = dtValue.Rows[0][0].ToString();
            dtValue.Dispose();

            return value;
        }

        /// <summary>
        /// Adds the children of nodeList, whose Name holds the parent ID, and recurses into each
        /// child, so the whole subtree under a root is built depth-first from the same in-memory
        /// table.
        /// </summary>
        private void LoadChildList(TreeNode nodeList, ref DataTable dtBillList)
        {
            DataRow[] drBillList = dtBillList.Select("PID=" + nodeList.Name);
            foreach (DataRow item in drBillList)
            {
                LoadChildList(nodeList.Nodes.Add(item["ID"].ToString(), item["MC"].ToString()), ref dtBillList);
            }
        }

        /// <summary>
        /// Builds the bill items in two passes. First it groups the QD_XMTZ rows by ID, then it
        /// creates one BillItemData per QD_XM row and attaches the groups whose ID equals that
        /// row's ID.
        /// </summary>
        private void LoadBillItem()
        {
            if (String.IsNullOrEmpty(BillTag))
                return;

            Int32 tzID;
            //清单工作内容
            Dictionary<Int32, List<String>> dicTzWorkCont = new Dictionary<Int32, List<String>>();
            //清单工作特征
            Dictionary<Int32, List<String>> dicTzWorkTrait = new Dictionary<Int32, List<String>>();
            // For each ID, XMTZ values go to dicTzWorkCont and TZNR values go to dicTzWorkTrait,
            // in row order; two rows with ID 5 give lists of two entries each.
            DataTable dt1 = sqlDB.ExecuteQuerySQL("Select ID,XMTZ,TZNR From QD_XMTZ");
            foreach (DataRow item in dt1.Rows)
            {
                tzID = Convert.ToInt32(item["ID"]);

                if (dicTzWorkCont.ContainsKey(tzID))
                    dicTzWorkCont[tzID].Add(item["XMTZ"].ToString());
                else
                {
                    List<String> tempList1 = new List<String>();
                    tempList1.Add(item["XMTZ"].ToString());
                    dicTzWorkCont.Add(tzID, tempList1);
                }

                if (dicTzWorkTrait.ContainsKey(tzID))
                    dicTzWorkTrait[tzID].Add(item["TZNR"].ToString());
                else
                {
                    List<String> tempList2 = new List<String>();
                    tempList2.Add(item["TZNR"].ToString());
                    dicTzWorkTrait.Add(tzID, tempList2);
                }
            }

            Int32 currCount = 0;
            BillItemData currBillData = null;
            DataTable dt = sqlDB.ExecuteQuerySQL("Select ID,XMBH,XMMC,GZNR,DW,LevelID From QD_XM");
            dicBillItem.Clear();
            dicBillItem = new Dictionary<Int32, BillItemData>(dt.Rows.Count);
            _billItem = new BillItemData[dt.Rows.Count];
            foreach (DataRow dr in dt.Rows)
            {
                // An item with no QD_XMTZ rows is built with null, while WrokTraits gets an empty
                // array.
                tzID = Convert.ToInt32(dr["ID"]);
                if (dicTzWorkCont.ContainsKey(tzID))
                {
                    currBillData = new BillItemData(dr, dicTzWorkCont[tzID].ToArray());
                }
                else
                {
                    currBillData = new BillItemData(dr, null);
                }
                if (dicTzWorkTrait.ContainsKey(tzID))
                {
                    currBillData.WrokTraits = dicTzWorkTrait[tzID].ToArray();
                }
                else
                {
                    currBillData.WrokTraits = new List<String>().ToArray();
                }

                // The array keeps every row, repeated IDs included, while the dictionary keeps
                // only the first row for each ID.
                _billItem[currCount] = currBillData;


                if (!dicBillItem.ContainsKey(currBillData.ID))
                    dicBillItem.Add(currBillData.ID, currBillData);
                currCount += 1;
            }
            dicTzWorkCont.Clear();
            dt.Dispose();
            dt1.Dispose();
        }

        /// <summary>
        /// Creates one QuotaItemData per DE_XM row from ID, BH, MC, DW and LevelID. A row whose ID
        /// was already seen is skipped, so it is in neither the array nor the dictionary.
        /// </summary>
        private void LoadQuotaItem()
        {
            if (String.IsNullOrEmpty(this.QuotaTag))
                return;

            Int32 currCount = 0;
            DataTable dt = sqlDB.ExecuteQuerySQL("Select * From DE_XM");
            dicQuotaItem.Clear();
            _quotaItem = new QuotaItemData[dt.Rows.Count];
            dicQuotaItem = new Dictionary<Int32, QuotaItemData>(dt.Rows.Count);
            foreach (DataRow dr in dt.Rows)
            {
                QuotaItemData item = new QuotaItemData(Convert.ToInt32(dr["ID"]), dr["BH"].ToString(), dr["MC"].ToString(), dr["DW"].ToString(),dr["LevelID"].ToString());
                if (dicQuotaItem.ContainsKey(item.ID))
                    continue;
                _quotaItem[currCount] = item;
                dicQuotaItem.Add(item.ID, item);
                currCount++;
            }
        }

        /// <summary>
        /// Reloads the property-to-item mapping for the current bill province and year. PropertyId
        /// must be unique there, because Dictionary.Add throws on a repeat.
        /// </summary>
        private void LoadBillMatchMapping()
        {
            if (String.IsNullOrEmpty(BillTag))
                return;

            dicBillMatchMapping.Clear();
            DataTable dt = sqlDB.ExecuteQuerySQL(String.Format("Select PropertyId,ItemId From Az_Bill_Mapping Where ProvinceId={0} And Year={1}", (SByte)BillProvince, BillYear));
            foreach (DataRow dr in dt.Rows)
            {
                dicBillMatchMapping.Add(Convert.ToInt32(dr["PropertyId"]), Convert.ToInt32(dr["ItemId"]));
            }
            dt.Dispose();
        }

        /// <summary>
        /// Reloads the quota mapping for the current quota province and year. Each PropertyId must
        /// be unique, as in the bill version.
        /// </summary>
        private void LoadQuotaMatchMapping()
        {
            if (String.IsNullOrEmpty(QuotaTag))
                return;

            dicQuotaMatchMapping.Clear();
            DataTable dt = sqlDB.ExecuteQuerySQL(String.Format("Select PropertyId,ItemId From Az_Quota_Mapping Where ProvinceId={0} And Year={1}", Convert.ToInt32(this.QuotaProvince), this.QuotaYear));
            foreach (DataRow dr in dt.Rows)
            {
                // ItemId is a comma list such as "12,15", parsed into [12, 15]. An empty or
                // non-numeric part makes Int32.Parse throw.
                String[] arrId = dr["ItemId"].ToString().Split(',');
                Int32[] arrId2 = new Int32[arrId.Length];
                for (Int32 i = 0; i <= arrId.Length-1; i++)
                {
                    arrId2[i] = Int32.Parse(arrId[i]);
                }
                dicQuotaMatchMapping.Add(Convert.ToInt32(dr["PropertyId"]), arrId2);
            }
            dt.Dispose();
        }

        /// <summary>
        /// Splits the text at its first two spaces into operand, operator and value, and the value
        /// keeps any later spaces: "[W] &gt;= 5 a" gives ("[W]", "&gt;=", "5 a"). Text with fewer
        /// than two spaces makes Substring throw, because IndexOf returns -1.
        /// </summary>
        private Tuple<String, String, String> AnalyseCondition(String conditionExpression)
        {
            Int32 index = conditionExpression.IndexOf(' ');
            String A = conditionExpression.Substring(0, index);
            conditionExpression = conditionExpression.Substring(index + 1);
            index = conditionExpression.IndexOf(' ');
            String B = conditionExpression.Substring(0, index);
            String C = conditionExpression.Substring(index + 1);

            return new Tuple<string, string, string>(A, B, C);
        }

        /// <summary>
        /// Rebuilds dicBillCondition from Az_Bill_Condition for the current province and year. Rows
        /// whose Type is not an AzComponentType name are skipped. Each row gives one BillQuotaMatch
        /// with a single item id and the conditions from its ';'-separated Condition text.
        /// </summary>
        private void LoadBillConditionData()
        {
            if (String.IsNullOrEmpty(BillTag))
                return;

            AzComponentType componentType = AzComponentType.未定义;
            LogicOperatorType logicOperator = 0;

            // 匹配条件
            Dictionary<AzComponentType, List<BillQuotaMatch>> tempDic1 = new Dictionary<AzComponentType, List<BillQuotaMatch>>();
            DataTable dt;
            dt = sqlDB.ExecuteQuerySQL("Select Type,KeyWord,Condition,ItemId,OrderId From Az_Bill_Condition Where ProvinceId=" +
                String.Format("{0} And Year={1} Order By OrderId", Convert.ToInt32(BillProvince), BillYear));
            foreach (DataRow dr in dt.Rows)
            {
                if (!Enum.TryParse(dr["Type"].ToString(), out componentType))
                    continue;
                if (!tempDic1.ContainsKey(componentType))
                {
                    tempDic1.Add(componentType, new List<BillQuotaMatch>());
                }
                BillQuotaMatch data = new BillQuotaMatch(componentType);
                data.Keyword = dr["Keyword"].ToString();
                data.AddItemId(Convert.ToInt32(dr["ItemId"]));
                data.OrderId = Convert.ToInt32(dr["OrderId"]);
                String[] arrConditionString = dr["Condition"].ToString().Split(';');
                foreach (String condition in arrConditionString)
                {
                    // Empty pieces, such as the one after a trailing ';', are ignored. Every other
                    // piece must have the "operand operator value" form that AnalyseCondition
                    // reads.
                    if (condition.Length == 0)
                        continue;
                    Tuple<String, String, String> tpl = AnalyseCondition(condition);
                    logicOperator = MathEx.GetLogicOperatorType(tpl.Item2);
                    data.AddCondition(tpl.Item1, logicOperator, tpl.Item3);
                }
                tempDic1[componentType].Add(data);
            }

            // 匹配条件排序
            dicBillCondition.Clear();
            // After sorting, OrderId is renumbered from 1 within each type, so stored orders 3, 7
            // and 20 become 1, 2 and 3. The list is added before it is sorted, but it is the same
            // object, so the dictionary holds the sorted order.
            foreach (var item in tempDic1)
            {
                dicBillCondition.Add(item.Key, item.Value);
                item.Value.Sort();
                for (int i = 0; i < item.Value.Count; i++)
                {
                    item.Value[i].OrderId = i + 1;
                }
            }
            tempDic1.Clear();
        }

        /// <summary>
        /// Works like LoadBillConditionData on Az_Quota_Condition, except that ItemId is a comma
        /// list and every id in it is added to the condition.
        /// </summary>
        private void LoadQuotaConditionData()
        {
            if (String.IsNullOrEmpty(QuotaTag))
                return;

            AzComponentType componentType = AzComponentType.未定义;
            LogicOperatorType logicOperator = 0;

            // 匹配条件
            Dictionary<AzComponentType, List<BillQuotaMatch>> tempDic1 = new Dictionary<AzComponentType, List<BillQuotaMatch>>();
            DataTable dt = sqlDB.ExecuteQuerySQL("Select Type,Keyword,Condition,ItemId,OrderId From Az_Quota_Condition Where ProvinceId=" +
                String.Format("{0} And Year={1} Order By OrderId", Convert.ToInt32(QuotaProvince), QuotaYear));
            foreach (DataRow dr in dt.Rows)
            {
                if (!Enum.TryParse(dr["Type"].ToString(), out componentType))
                    continue;
                if (!tempDic1.ContainsKey(componentType))
                {
                    tempDic1.Add(componentType, new List<BillQuotaMatch>());
                }
                BillQuotaMatch data = new BillQuotaMatch(componentType);
                data.Keyword = dr["Keyword"].ToString();
                data.OrderId = Convert.ToInt32(dr["OrderId"]);
                // Convert.ToInt32 throws on an empty or non-numeric part, so a row with an empty
                // ItemId makes the whole load fail.
                String[] arrItem = dr["ItemId"].ToString().Split(',');
                foreach (String value in arrItem)
                {
                    data.AddItemId(Convert.ToInt32(value));
                }
                String[] arrConditionString = dr["Condition"].ToString().Split(';');
                foreach (String condition in arrConditionString)
                {
                    if (condition.Length == 0)
                        continue;
                    Tuple<String, String, String> tpl = AnalyseCondition(condition);
                    logicOperator = MathEx.GetLogicOperatorType(tpl.Item2);
                    data.AddCondition(tpl.Item1, logicOperator, tpl.Item3);
                }
                tempDic1[componentType].Add(data);
            }

            // 匹配条件排序
            dicQuotaCondition.Clear();
            foreach (var item in tempDic1)
            {
                dicQuotaCondition.Add(item.Key, item.Value);
                item.Value.Sort();
                for (int i = 0; i < item.Value.Count; i++)
                {
                    item.Value[i].OrderId = i + 1;
                }
            }
            tempDic1.Clear();
        }

        /// <summary>
        /// Replaces every row of the current province and year in the chosen condition table.
        /// Conditions of all types are gathered and sorted into one list, so rows are inserted in
        /// that combined order, each with its OrderId as held in memory.
        /// </summary>
        private void WriteBillQuotaCondition(Boolean isBill)
        {
            if (sqlDB == null)
                return;

            String tableName = isBill ? "Az_Bill_Condition" : "Az_Quota_Condition";
            Dictionary<AzComponentType, List<BillQuotaMatch>> dicCondition = isBill ? dicBillCondition : dicQuotaCondition;
            Int32 provinceId = Convert.ToInt32(isBill ? _billProvince : _quotaProvince);
            UInt16 year = isBill ? _billYear : _quotaYear;

            // 收集所有匹配条件并排序
            List<BillQuotaMatch> allCondition = new List<BillQuotaMatch>(100);
            foreach (var item in dicCondition)
            {
                allCondition.AddRange(item.Value);
            }
            allCondition.Sort();

            // 清空数据
            sqlDB.ExecuteNonQuerySQL(String.Format("Delete From {0} Where ProvinceId={1} And Year={2}",
                tableName, provinceId, year), false);

            // 写新数据
            String strTextInsertSQL = String.Format("Insert Into {0}(ProvinceId,Year,Type,Keyword,Condition,ItemId,OrderId) Values({1},{2}",
                tableName, provinceId, year);
            for (Int32 i = 0; i < allCondition.Count; i++)
            {
                BillQuotaMatch match = allCondition[i];
                // Conditions with no item are not written. A bill condition stores its first item
                // id, and a quota condition stores all of its ids as a comma list.
                if (match.ItemIds.Count < 1)
                    continue;
                // Condition parts are joined with ';', the separator that the load methods split
                // on.
                String conditionItem = String.Join(";",match.ConditionItem);

                sqlDB.ExecuteNonQuerySQL(String.Format("{0},?,?,?,?,?)", strTextInsertSQL), false,
                    match.ComponentType.ToString(), match.Keyword, conditionItem,
                    isBill ? (Object)match.ItemIds[0] : String.Join(",", match.ItemIds), match.OrderId);
            }
        }

        /// <summary>
        /// Rewrites the mapping table for the current province and year from the in-memory mapping.
        /// Bill entries with item id 0 are dropped. Quota ids are de-duplicated, sorted and
        /// stripped of 0, so {15, 12, 15, 0} becomes "12,15", and an entry left empty is dropped.
        /// </summary>
        private void WriteBillQuotaMatch(Boolean isBill)
        {
            if (sqlDB == null)
                return;

            Dictionary<Int32, Int32[]> dic = new Dictionary<int, int[]>();

            if (isBill)
            {
                foreach (var item in dicBillMatchMapping)
                {
                    if (item.Value == 0)
                        continue;
                    dic.Add(item.Key, new Int32[] { item.Value });
                }
            }
            else
            {
                SortedSet<Int32> sortedId = new SortedSet<int>();
                foreach (var item in dicQuotaMatchMapping)
                {
                    sortedId.Clear();
                    foreach (Int32 id in item.Value)
                    {
                        sortedId.Add(id);
                    }
                    sortedId.Remove(0);
                    if (sortedId.Count == 0)
                        continue;
                    dic.Add(item.Key, sortedId.ToArray());
                }
            }

            String tableName = isBill ? "Az_Bill_Mapping" : "Az_Quota_Mapping";
            Int32 provinceId = Convert.ToInt32(isBill ? _billProvince : _quotaProvince);
            UInt16 year = isBill ? _billYear : _quotaYear;

            // 清空数据
            sqlDB.ExecuteNonQuerySQL(String.Format("Delete From {0} Where ProvinceId={1} And Year={2}",
                tableName, provinceId, year), false);

            String strTextInsertSql = String.Format("Insert Into {0}(ProvinceId,Year,PropertyId,ItemId) Values({1},{2}",
                tableName, provinceId, year);

            foreach (var item in dic)
            {
                String valueText = String.Join(",", item.Value);

                // ItemId is written as quoted text, the comma list that LoadQuotaMatchMapping
                // splits.
                sqlDB.ExecuteNonQuerySQL(String.Format("{0},{1},'{2}')",
                    strTextInsertSql, item.Key, valueText), false);
            }
        }

        /// <summary>
        /// Writes the in-memory name formats of the loaded quota items to the per-catalogue table.
        /// It clears every row's format first, then updates by ID only the items that have a
        /// pattern or a replace format. It opens no transaction itself; CommitDataToDB calls it
        /// inside one.
        /// </summary>
        private void WriteQuotaItemNameFormat()
        {
            Int32 maxRgxID = 0;
            Int32 currRgxID = 0;
            Dictionary<String, Int32> dicRegex = new Dictionary<string, int>();

            DataTable dt = SysDB.ExecuteQuerySQL("Select * From Regex_DE_XM Order By ID");
            foreach (DataRow dr in dt.Rows)
            {
                currRgxID = Convert.ToInt32(dr["ID"]);
                if (maxRgxID < currRgxID) maxRgxID = currRgxID;
                dicRegex.Add(dr["Regex"].ToString(), currRgxID);
            }

            // 更新匹配格式
            String tableName = String.Format("DE_{0}_XM", this.GetProvinceAbbreviation(this.QuotaProvince.ToString()) + this.QuotaYear);
            SysDB.ExecuteNonQuerySQL(String.Format("Update {0} Set ReplaceFormat=null,RgxID=null", tableName), false);

            String strUpdateSQL = String.Format("Update {0} Set ReplaceFormat=?,RgxID=? Where ID=?", tableName);
            // Items with neither a pattern nor a format keep the NULLs set by the reset above.
            IEnumerable<QuotaItemData> quotaData = from quotaItem in QuotaItem
                                                         where quotaItem.RegexItemName != null || !String.IsNullOrEmpty(quotaItem.ReplaceFormat)
                                                         select quotaItem;
            foreach (QuotaItemData item in quotaData)
            {
                // 是否存在匹配正则
                Object oRegexId;
                if (item.RegexItemName == null)
                {
                    oRegexId = DBNull.Value;
                }
                else
                {
                    // The pattern text from Regex.ToString is the key into Regex_DE_XM. An unseen
                    // pattern gets the largest id plus one and is inserted before the update that
                    // refers to it.
                    String regexString = item.RegexItemName.ToString();
                    if (!dicRegex.TryGetValue(regexString, out currRgxID))
                    {
                        maxRgxID++;
                        currRgxID = maxRgxID;
                        dicRegex.Add(regexString, maxRgxID);
                        SysDB.ExecuteNonQuerySQL("Insert Into Regex_DE_XM(ID,Regex) Values(?,?)", false,
                            maxRgxID, regexString);
                    }
                    oRegexId = currRgxID;
                }
                Object oFormat;
                if (String.IsNullOrEmpty(item.ReplaceFormat))
                    oFormat = DBNull.Value;
                else
                    oFormat = item.ReplaceFormat;

                // 更新匹配格式
                SysDB.ExecuteNonQuerySQL(strUpdateSQL, false, oFormat, oRegexId, item.ID);
            }
        }

        #endregion

        /// <summary>
        /// Replaces every row of SysDB's Az_Quota_Condition, for all provinces and years, with rows
        /// converted from sdfDB's Az_Quota_Condition. Returns true once the work is done; any
        /// exception rolls back and returns false.
        /// </summary>
        public Boolean ReadQuotaMatchCondition(ISqlDB sdfDB)
        {
            try
            {
                this.SysDB.BeginTransaction();
                List<String> tempList = new List<String>(8);
                AzComponentType aztype = AzComponentType.未定义;
                Dictionary<AzComponentType, HashSet<String>> hashSets = new Dictionary<AzComponentType, HashSet<String>>();
                this.SysDB.ExecuteNonQuerySQL("Delete From Az_Quota_Condition", false);
                // Splits a part such as "W>='100'" into A "W", B ">=" and C "'100'". A part with
                // no operator, or with a second one, fails the match and is dropped.
                Regex regex = new Regex(@"^(?<A>[^=<>]+)(?<B>[=<>]{1,2})(?<C>[^=<>]+)$");
                DataTable dt = sdfDB.ExecuteQuerySQL("Select * From Az_Quota_Condition Order By ProvinceId,QuotaYear,TypeId");
                String insertTextSql = "Insert Into Az_Quota_Condition(ProvinceId,Year,Type,Keyword,Condition,ItemId,OrderId) Values(?,?,?,?,?,?,?)";
                foreach (DataRow dr in dt.Rows)
                {
                    tempList.Clear();
                    Enum.TryParse(dr["TypeId"].ToString(), out aztype);
                    // Source conditions are separated by either an ASCII comma or a full-width
                    // comma.
                    String[] tempArr = dr["Condition"].ToString().Split(new Char[] { ',', '，' });
                    List<String> otherV = ComponentMethod.GetComponentPropertyNames(aztype).ToList();
                    AzComponent azCom = ComponentMethod.CreateComponent(aztype);

                    // Components that have a section perimeter or area also accept those derived
                    // names as operands.
                    if (azCom is IGetSectionPerimeter)
                    {
                        otherV.Add("截面周长(mm)");
                    }
                    if (azCom is IGetSectionArea)
                    {
                        otherV.Add("截面面积(㎜²)");
                    }
                    foreach (string item in tempArr)
                    {
                        Match ma = regex.Match(item);
                        if (!ma.Success)
                            continue;
                        // An operand that is not a property of the type is either rewritten into
                        // an expression below or, in all other cases, recorded in hashSets and
                        // left out of the row.
                        if (!otherV.Contains(ma.Groups["A"].Value))
                        {
                            if (ma.Groups["A"].Value == "专业类型")
                            {
                                tempList.Add(String.Format("[{0}] {1} {2}", ma.Groups["A"].Value,
                                    ma.Groups["B"].Value, ma.Groups["C"].Value.Trim('\'')));
                            }
                            else if (ma.Groups["A"].Value == "公称直径(mm)" && otherV.Contains("管径(mm)"))
                            {
                                tempList.Add(String.Format("[{0}] {1} {2}", "管径(mm)",
                                    ma.Groups["B"].Value, ma.Groups["C"].Value.Trim('\'')));

                            }
                            else if (ma.Groups["A"].Value == "半周长(mm)" && aztype == AzComponentType.配电箱)
                            {
                                // The half perimeter becomes width plus height, so a 400 by 600
                                // box gives 1000.
                                tempList.Add(String.Format("[宽度(mm)]+[高度(mm)] {0} {1}",
                                    ma.Groups["B"].Value, ma.Groups["C"].Value.Trim('\'')));
                            }
                            else if (ma.Groups["A"].Value == "表面积(㎡)" && aztype == AzComponentType.静压箱)
                            {
                                // Twice the sum of the three face areas: width 2, height 3 and
                                // thickness 4 give 2*(6+8+12) = 52.
                                tempList.Add(String.Format("([宽度(mm)]*[高度(mm)]+[宽度(mm)]*[厚度(mm)]+[高度(mm)]*[厚度(mm)])*2 {0} {1}",
                                    ma.Groups["B"].Value, ma.Groups["C"].Value.Trim('\'')));
                            }
                            else if (ma.Groups["A"].Value == "截面周长(mm)" && aztype == AzComponentType.消声器)
                            {
                                // For this type the section perimeter is twice width plus height:
                                // 200 by 100 gives 600.
                                tempList.Add(String.Format("([宽度(mm)]+[高度(mm)])*2 {0} {1}",
                                    ma.Groups["B"].Value, ma.Groups["C"].Value.Trim('\'')));
                            }
                            else if (ma.Groups["A"].Value == "截面周长(mm)" && aztype == AzComponentType.桥架)
                            {
                                // For this type the perimeter counts the width once and the height
                                // twice: 100 by 50 gives 200.
                                tempList.Add(String.Format("[宽度(mm)]+2*[高度(mm)] {0} {1}",
                                    ma.Groups["B"].Value, ma.Groups["C"].Value.Trim('\'')));
                            }
                            else
                            {
                                HashSet<String> tempSet;
                                if (!hashSets.TryGetValue(aztype, out tempSet))
                                {
                                    tempSet = new HashSet<string>();
                                    hashSets.Add(aztype, tempSet);
                                }
                                tempSet.Add(ma.Groups["A"].Value);
                            }
                        }
                        else
                        {
                            tempList.Add(String.Format("[{0}] {1} {2}", ma.Groups["A"].Value,
                                ma.Groups["B"].Value, ma.Groups["C"].Value.Trim('\'')));
                        }
                    }
                    // A row with no usable part is still inserted, with an empty Condition, and
                    // LoadQuotaConditionData then adds no condition parts to it.
                    string tempCV = "";
                    if (tempList.Count > 0)
                    {
                        tempCV = String.Join(";", tempList);
                    }
                    // The source columns QuotaYear, QuotaId and OrderID go to Year, ItemId and
                    // OrderId. The type is written by name so that LoadQuotaConditionData can
                    // parse it back.
                    this.SysDB.ExecuteNonQuerySQL(insertTextSql, false, dr["ProvinceId"], dr["QuotaYear"], aztype.ToString(), dr["KeyWord"], tempCV, dr["QuotaId"], dr["OrderID"]);
                }
                this.SysDB.CommitTransaction();
                string tempText = null;
                // After the commit, the dropped operands are listed per type, one entry each after
                // a line break such as "\r\nT:a,b", and the list goes to the clipboard. Nothing is
                // copied when no operand was dropped.
                foreach (var item in hashSets)
                {
                    tempText += "\r\n" + item.Key.ToString() + ":" + String.Join(",", item.Value);
                }
                if (!String.IsNullOrEmpty(tempText))
                    Clipboard.SetText(tempText);
                return true;
            }
            catch (Exception)
            {
                this.SysDB.RollbackTransaction();
                return false;
            }
        }
    }

}
