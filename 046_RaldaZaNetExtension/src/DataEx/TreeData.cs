/*
 * Builds ordered trees of TreeData nodes, each with a parent link, a child list shown read-only
 * through ChildDatas, an ID and a name. TreeDataManager owns a hidden RootData whose children are
 * the top-level nodes, plus a dictionary from ID to registered node. InsertChildData attaches a
 * node and asks the parent's manager, if any, to register it through AddData, which assigns the
 * smallest free positive ID and subscribes to the node's AfterRemove. Remove and RemoveChildData
 * raise AfterRemove so the manager drops the entry before the ID is zeroed. Trees without a
 * manager can number themselves with AllocateTempID.
 */
namespace RaldaZa.NetExtension.DataEx
{
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.ComponentModel;
    using System.Linq;

    /// <summary>
    /// 树结构的数据对象
    /// </summary>
    public class TreeData : System.IComparable<TreeData>
    {
        /// <summary>
        /// Zero while unregistered. The manager sets it on registration, or AllocateTempID does;
        /// Remove and ClearTempId reset it to 0.
        /// </summary>
        private int _id;
        /// <summary>
        /// Null for a detached node. Nodes added through a manager have the hidden root as their
        /// top ancestor.
        /// </summary>
        private TreeData _parent;
        private TreeDataManager _dataManager;
        /// <summary>
        /// Live read-only view over lisChildData: callers see every change but can only alter the
        /// list through this class's methods.
        /// </summary>
        private readonly ReadOnlyCollection<TreeData> _childDatas;

        private readonly List<TreeData> lisChildData = new List<TreeData>();
        /// <summary>
        /// Only the parameterless constructor keeps this default; the other constructor replaces
        /// it.
        /// </summary>
        private string _name = "未命名";

        /// <summary>
        /// 树结构的数据对象
        /// </summary>
        public TreeData()
        {
            this._childDatas = new ReadOnlyCollection<TreeData>(this.lisChildData);
        }

        /// <summary>
        /// 树结构的数据对象
        /// </summary>
        public TreeData(string dataName)
        {
            // The name is trimmed before the emptiness check, so '  ' is rejected and ' A ' is
            // stored as 'A'.
            dataName = dataName.Trim();
            if (string.IsNullOrEmpty(dataName))
            {
                throw new System.Exception("构造函数参数“" + nameof(dataName) + "”不能为空！");
            }
            this._name = dataName;
            this._childDatas = new ReadOnlyCollection<TreeData>(this.lisChildData);
        }

        /// <summary>
        /// ID is virtual, and the manager's root overrides it to 0. So top-level managed nodes
        /// report ParentID 0, the same as a parentless node.
        /// </summary>
        [Browsable(false)]
        public virtual int ID => this._id;

        /// <summary>
        /// 父级数据ID
        /// </summary>
        [Browsable(false)]
        public int ParentID => this._parent == null ? 0 : this._parent.ID;

        /// <summary>
        /// 当前数据的层数",未拥有父级节点时此值为0，每多一个父级节点加1"
        /// </summary>
        [Browsable(false)]
        public int Level
        {
            get
            {
                // Counts ancestors by walking Parent links. Under a manager the hidden root counts
                // too, so a top-level node reports 1 and its child 2.
                int i = 0;
                for (TreeData parentData = this.Parent; parentData != null; parentData = parentData.Parent)
                {
                    i++;
                }
                return i;
            }
        }

        /// <summary>
        /// 数据名
        /// </summary>
        [DisplayName("名称"), Description("指示数据的名称文本值。")]
        public virtual string Name
        {
            get
            {
                return this._name;
            }
            set
            {
                // Values are trimmed on set; unlike the constructor, this accepts an empty result.
                this._name = value.Trim();
            }
        }

        /// <summary>
        /// 父级数据
        /// </summary>
        [Browsable(false)]
        public TreeData Parent => this._parent;

        /// <summary>
        /// 数据管理器
        /// </summary>
        [Browsable(false)]
        public TreeDataManager DataManager => this._dataManager;

        /// <summary>
        /// 所有子级数据。
        /// </summary>
        [Browsable(false)]
        public ReadOnlyCollection<TreeData> ChildDatas => this._childDatas;

        /// <summary>
        /// 开发人员可存储的辅助数据。
        /// </summary>
        [Browsable(false)]
        public object Tag { get; set; }

        /// <summary>
        /// 为当前数据添加子级数据
        /// </summary>
        /// <param name="dataName">数据名</param>
        /// <returns>新创建在数据对象</returns>
        public virtual TreeData AddChildData(string dataName)
        {
            // Creates the node and attaches it with recursive true; the overload below enforces
            // the type rule.
            TreeData newData = new TreeData(dataName);
            this.AddChildData(newData, true);
            return newData;
        }


        /// <summary>
        /// 为当前数据添加子级数据
        /// </summary>
        /// <param name="childData">要添加到数据</param>
        public virtual void AddChildData(TreeData childData,bool recursive = true)
        {
            // Every child of one parent must have the exact runtime type of the first child. Once
            // a subclass node is added, plain TreeData nodes are refused, and the reverse holds
            // too.
            if (this.lisChildData.Count > 0)
            {
                System.Type type = this.lisChildData[0].GetType();
                System.Type type2 = childData.GetType();
                if (type != type2)
                {
                    throw new System.Exception("要添加的数据类型与当前数据对象子级数据列表中已存在的数据的类型不一致(" + type.ToString() + "≠" + type2.ToString() + ")！");
                }
            }
            // An index of -1 appends at the end.
            this.InsertChildData(childData, -1, recursive);
        }

        /// <summary>
        /// 为当前数据添加父级数据
        /// </summary>
        /// <param name="dataName">数据名</param>
        /// <returns>当前数据</returns>
        public virtual TreeData AddParentData(string dataName)
        {
            TreeData newData = new TreeData(dataName);
            this.AddParentData(newData);
            // Returns the new parent node, which ends up between this node and its previous
            // parent.
            return newData;
        }

        /// <summary>
        /// 无临时ID时为当前数据及其所有子级数据自动分配临时ID
        /// </summary>
        /// <param name="nagative">是否从负数开始编号</param>
        public void AllocateTempID(bool nagative = false)
        {
            // 如果当前数据已被数据管理器管理则退出
            if (this.DataManager != null)
            {
                // Managed nodes keep the manager's IDs; temporary numbering applies only to trees
                // without a manager.
                return;
            }
            // 获取所有子级数据
            List<TreeData> lisChildData = new List<TreeData>();
            // Descendants come depth-first in pre-order, which fixes the numbering. Root R with
            // children A (holding A1) and B gets R=1, A=2, A1=3, B=4, or -1, -2, -3, -4 when
            // negative.
            this.GetChildDatas(this, ref lisChildData);
            if (nagative)
            {
                // 使用负数根节点
                this._id = -1;
                int iValue = -2;
                for(int i = 0; i < lisChildData.Count; i++)
                {
                    lisChildData[i]._id = iValue;
                    iValue--;
                }
            }
            else
            {
                this._id = 1;
                for(int i = 0; i < lisChildData.Count; i++)
                {
                    lisChildData[i]._id = i + 2;
                }
            }
        }

        /// <summary>
        /// 清除当前数据及所有子级数据的临时ID
        /// </summary>
        public void ClearTempId()
        {
            // 已被数据管理器管理则退出
            if (this.DataManager != null)
            {
                return;
            }
            List<TreeData> lisChildDatas = new List<TreeData>();
            this.GetChildDatas(this, ref lisChildDatas);
            // Puts this node and every descendant back to the unregistered value 0.
            this._id = 0;
            foreach(TreeData data in lisChildDatas)
            {
                data._id = 0;
            }
        }

        /// <summary>
        /// 以当前数据作为基准,比较当前数据与目标数据。
        /// </summary>
        /// <param name="other">要比较的目标数据。</param>
        /// <returns></returns>
        public virtual int CompareTo(TreeData other)
        {
            // Culture-sensitive name comparison used by Sort. IDs play no part, so equal names
            // compare as 0.
            return this._name.CompareTo(other._name);
        }

        /// <remarks>
        /// @param separator : 路径分隔符
        /// </remarks>
        public string GetPath(char separator = '/')
        {
            // 获取父节点路径
            var parentData = this.GetParentDatas();
            // 定义父路径构造器
            System.Text.StringBuilder sbPath = new System.Text.StringBuilder();
            // 逐级构造父级路径
            foreach (var parent in parentData)
            {
                // Ancestors arrive root first, with the manager's hidden root already dropped. For
                // C under B under A, the builder holds '/A/B' here and '/A/B/C' after the next
                // append.
                sbPath.Append(separator.ToString() + parent.Name);
            }
            // 构造当前节点路径
            sbPath.Append(separator.ToString() + this._name);
            // 删除第一个分隔符
            sbPath.Remove(0, 1);
            // Stripping the leading separator gives 'A/B/C'; a node with no ancestors yields just
            // its name.
            return sbPath.ToString();
        }

        /// <summary>
        /// 指定索引位置插入子级数据
        /// </summary>
        /// <param name="childData">要插入的数据</param>
        /// <param name="index">要插入的位置，小于0插入到末尾</param>
        public void InsertChildData(TreeData childData, int index, bool recursive)
        {
            if (this.Equals(childData))
                throw new System.Exception("不能将自身添加到自身的子级数据列表中！");

            // 删除原层级对应的数据
            if (childData.DataManager != null && this.DataManager != null && childData.DataManager.Equals(this.DataManager))
            {
                // Within the same manager the node is only unlinked from its old parent, so it
                // keeps its ID, its registration and its whole subtree.
                if (childData.Parent != null)
                {
                    childData._parent.lisChildData.Remove(childData);
                }
            }
            else
            {
                // Otherwise the node is fully detached first. With recursive true its subtree
                // comes along, but every ID in it is cleared and dropped from any old manager;
                // with false its children stay with its old parent and it arrives alone.
                childData.Remove(recursive);
            }
            // Once linked, the node and its descendants are registered with fresh IDs by the
            // parent's manager, if any; an already registered node is left as it is. An index
            // below 0, or at or past the count, appends: 5 on three children appends.
            childData._parent = this;
            
            // 添加子级数据到数据管理器
            this._dataManager?.AddData(childData);
            
            // 索引值小于0或者大于最大索引则添加数据到末尾
            if (index < 0 || index > lisChildData.Count - 1)
                lisChildData.Add(childData);
            else
                lisChildData.Insert(index, childData);
        }

        /// <summary>
        /// 在指定的数据位置添加子级数据
        /// </summary>
        /// <param name="newData">要插入的数据</param>
        /// <param name="oldData">指定的数据位置</param>
        /// <param name="isBefore">是否插入到位置数据之前</param>
        public virtual void InsertChildData(TreeData newData, TreeData oldData, bool isBefore, bool recursive = true)
        {
            if (this.lisChildData.Count > 0)
            {
                System.Type type = this.lisChildData[0].GetType();
                System.Type type2 = newData.GetType();
                if (type != type2)
                {
                    throw new System.Exception("要添加的数据类型与当前数据对象子级数据列表中已存在的数据的类型不一致(" + type.ToString() + "≠" + type2.ToString() + ")！");
                }
            }
            // An oldData that is not a direct child gives -1, so the new node is appended whatever
            // isBefore says. For [A,B,C], inserting X after B turns index 1 into 2 and yields
            // [A,B,X,C].
            int index = this.GetDataIndex(oldData);
            if (!isBefore && index >= 0)
            {
                index++;
            }
            this.InsertChildData(newData, index, recursive);
        }

        /// <summary>
        /// 获取所有子级数据对象
        /// </summary>
        /// <param name="containThis">是否包含当前数据</param>
        /// <param name="dataType">要获取的数据类型，为null时获取全部类型</param>
        /// <returns></returns>
        public List<TreeData> GetAllDatas(bool containThis, System.Type dataType = null)
        {
            List<TreeData> listResult = new List<TreeData>();
            if (containThis)
            {
                // Types must match exactly; subclasses of dataType are not included.
                if (dataType == null || GetType() == dataType)
                {
                    listResult.Add(this);
                }
            }
            if (lisChildData.Count == 0)
            {
                return listResult;
            }
            List<TreeData> listChildDatas = new List<TreeData>();
            // Descendants follow depth-first in pre-order, after this node when it is included.
            GetChildDatas(this, ref listChildDatas);
            if (dataType == null)
            {
                listResult.AddRange(listChildDatas);
            }
            else
            {
                // 获取所有指定类型的子级数据对象
                foreach (TreeData data in listChildDatas)
                {
                    if (data.GetType() == dataType)
                        listResult.Add(data);
                }
            }
            return listResult;
        }

        /// <summary>
        /// 获取指定类型的子级数据
        /// </summary>
        /// <param name="dataType">指定的数据类型，为null时获取全部类型的子级数据</param>
        /// <returns></returns>
        public TreeData[] GetChildDatas(System.Type dataType = null)
        {
            // Returns every descendant at any depth, in pre-order, not only direct children.
            return this.GetListChildDatas(dataType).ToArray();
        }

        /// <summary>
        /// 获取指定数据类型的子级数据的列表对象
        /// </summary>
        /// <param name="dataType">为null时获取全部类型</param>
        /// <returns></returns>
        public List<TreeData> GetListChildDatas(System.Type dataType = null)
        {
            return this.GetAllDatas(false, dataType);
        }

        /// <summary>
        /// 获取当前数据的所有父级节点数据(已排序，根节点数据在第一位)
        /// </summary>
        public TreeData[] GetParentDatas()
        {
            TreeData data = this;
            List<TreeData> lisParentData = new List<TreeData>();
            
            // 添加父级数据到列表
            for (; data.Parent != null; data = data.Parent)
            {
                // Collects ancestors nearest first, so the list ends with the topmost one.
                lisParentData.Add(data.Parent);
            }
            
            if (lisParentData.Count == 0)
            {
                return lisParentData.ToArray();
            }

            // 被数据管理器管理时去掉最顶层的根节点数据
            if (_dataManager != null)
            {
                // For a managed node the topmost ancestor is taken as the hidden root and dropped,
                // so a top-level managed node gets an empty array.
                lisParentData.RemoveAt(lisParentData.Count - 1);
            }

            // 数据列表逆向排序
            int index = lisParentData.Count - 1;
            // Copies back to front so the result starts at the root: ancestors [B, A] become [A,
            // B].
            TreeData[] arrParentDatas = new TreeData[index + 1];
            foreach (var item in lisParentData)
            {
                arrParentDatas[index] = item;
                index--;
            }
            return arrParentDatas;
        }

        /// <summary>
        /// 把当前数据从树结构的数据中删除
        /// </summary>
        /// <param name="recursive">递归删除：true，把当前数据及当前数据所有子级数据中父级数据对象置空；false，则把当前数据删除，并把当前数据的子级数据封闭父级数据对象赋给子级数据对象</param>
        public virtual void Remove(bool recursive = false)
        {
            if (recursive)
            {
                // Recursive removal keeps the subtree attached to this node but clears the ID and
                // manager of every descendant, raising AfterRemove for each.
                this.RemoveChildData();
            }
            else if (lisChildData.Count > 0)
            {
                // Non-recursive removal lifts the children, in order, into this node's place in
                // its parent: P=[X, N, Y] with N holding [c1, c2] becomes [X, c1, c2, Y]. Without
                // a parent the children are left parentless. Either way they keep their IDs and
                // manager.
                int index = -1;
                if (Parent != null)
                {
                    index = Parent.lisChildData.IndexOf(this);
                }
                foreach (TreeData item in lisChildData)
                {
                    item._parent = _parent;
                    if (!(index < 0))
                    {
                        _parent.lisChildData.Insert(index, item);
                        index++;
                    }
                }
                lisChildData.Clear();
            }
            // The event fires while the ID is still set, because the manager's handler removes the
            // dictionary entry by that ID. Zeroing _id first would remove the wrong key.
            AfterRemove?.Invoke(this, new System.EventArgs());
            _id = 0;
            _dataManager = null;
            if (_parent != null)
            {
                _parent.lisChildData.Remove(this);
                _parent = null;
            }
        }

        /// <summary>
        /// 排序所有子级数据
        /// </summary>
        /// <param name="recursive">是否递归排序所有子级数据</param>
        public void Sort(bool recursive = false)
        {
            // List.Sort goes by CompareTo, that is by name, and is not stable, so nodes with equal
            // names may change places.
            lisChildData.Sort();
            if (recursive)
            {
                foreach (TreeData item in lisChildData)
                {
                    item.Sort(recursive);
                }
            }
        }

        /// <summary>
        /// 交换指定两个数据的位置
        /// </summary>
        public bool SwopData(TreeData data1, TreeData data2)
        {
            // Both nodes must be distinct direct children; otherwise nothing moves and false is
            // returned.
            if (data1.Parent.Equals(this) && data2.Parent.Equals(this) && !data1.Equals(data2))
            {
                int origin = lisChildData.IndexOf(data1);
                int dest = lisChildData.IndexOf(data2);
                // The higher index is removed first so the lower one stays valid, and the lower
                // slot is refilled first. Swapping B and D in [A,B,C,D]: removing 3 then 1 leaves
                // [A,C], then inserting D at 1 and B at 3 gives [A,D,C,B].
                if (origin < dest)
                {
                    lisChildData.RemoveAt(dest);
                    lisChildData.RemoveAt(origin);
                    lisChildData.Insert(origin, data2);
                    lisChildData.Insert(dest, data1);
                }
                else
                {
                    lisChildData.RemoveAt(origin);
                    lisChildData.RemoveAt(dest);
                    lisChildData.Insert(dest, data1);
                    lisChildData.Insert(origin, data2);
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// 释放多余内存
        /// </summary>
        public void TrimExcess()
        {
            // Shrinks the child list's capacity to its count; order and contents are unchanged.
            this.lisChildData.TrimExcess();
        }

        public override string ToString()
        {
            // Gives text such as 'Pump[3]'; a detached node without a number shows [0].
            return this.Name + "[" + this.ID.ToString() + "]";
        }

        #region Protected

        /// <summary>
        /// 添加父级数据
        /// </summary>
        protected void AddParentData(TreeData parentData)
        {
            if (parentData.Equals(this))
            {
                throw new System.Exception("不能将自身作为自身的父级数据对象！");
            }
            // A parentless managed node hands its manager to the new parent, which gets an ID but
            // no dictionary entry. The AddChildData call below then sees both sharing one manager
            // and only relinks this node.
            if (Parent == null)
            {
                if (DataManager != null)
                {
                    parentData.SetDataManager(DataManager);
                }
            }
            else
            {
                // With a parent, the new node is first inserted just before this one in that
                // parent, and then this node moves under it. P=[A,B,C] with B gaining parent N
                // gives P=[A,N,C] and N=[B].
                Parent.InsertChildData(parentData, this, true);
            }
            parentData.AddChildData(this);
        }

        /// <summary>
        /// 获取所有子级数据
        /// </summary>
        protected void GetChildDatas(TreeData data, ref List<TreeData> lisChildData)
        {
            // Pre-order, depth-first: each child is added before its own descendants, and the
            // recursion goes as deep as the tree.
            foreach (TreeData item in data.lisChildData)
            {
                lisChildData.Add(item);
                this.GetChildDatas(item, ref lisChildData);
            }
        }

        /// <summary>
        /// 获取数据在列表中的位置
        /// </summary>
        /// <param name="childData"></param>
        /// <returns></returns>
        protected int GetDataIndex(TreeData childData)
        {
            // Returns -1 when childData is not a direct child.
            return lisChildData.IndexOf(childData);
        }

        /// <summary>
        /// 设置数据管理器
        /// </summary>
        /// <param name="dataManager">数据管理器</param>
        protected internal void SetDataManager(TreeDataManager dataManager)
        {
            if (dataManager == null)
            {
                throw new System.Exception("方法参数“dataManager”不能为Nothing(C#为null)!");
            }
            // The ID is taken from the manager before the manager is stored. The node does not
            // enter the manager's dictionary here; AddData does that.
            this._id = dataManager.GetNextDataId();
            this._dataManager = dataManager;
        }

        #endregion 方法(Protected)

        #region Private

        /// <summary>
        /// 删除所有子级数据
        /// </summary>
        private void RemoveChildData()
        {
            // Depth-first: each child clears its own subtree before its event fires and its ID is
            // zeroed, so deeper nodes leave the manager first.
            foreach (TreeData childData in lisChildData)
            {
                childData.RemoveChildData();
                // Raises this node's own event with the child as sender. The manager subscribed
                // its handler on every node it registered, and that handler removes the child's
                // entry by its still-set ID.
                AfterRemove?.Invoke(childData, new System.EventArgs());
                childData._id = 0;
                childData._dataManager = null;
            }
        }

        #endregion

        #region Internal

        /// <summary>
        /// TreeDataManager subscribes to this on each node it registers, to keep its ID dictionary
        /// in step with removals.
        /// </summary>
        internal event AfterRemoveEventHandler AfterRemove;

        #endregion

        internal delegate void AfterRemoveEventHandler(object sender, System.EventArgs e);
    }

    /// <summary>
    /// Registry for one tree: top-level nodes live under a private RootData, and dicData maps each
    /// registered node's ID to the node for GetDataByID.
    /// </summary>
    public class TreeDataManager
    {
        /// <summary>
        /// 顶级子节点数据
        /// </summary>
        public ReadOnlyCollection<TreeData> ChildDatas => this.dataRoot.ChildDatas;

        /// <summary>
        /// The root's ID is overridden to 0 and the root never enters dicData, so the first real
        /// node can take ID 1.
        /// </summary>
        private readonly RootData dataRoot = new RootData();
        private readonly Dictionary<int, TreeData> dicData = new Dictionary<int, TreeData>();

        public TreeDataManager()
        {
            // Gives the root this manager, so nodes inserted under it get registered.
            this.dataRoot.SetDataManager(this);
        }

        public virtual TreeData AddChildData(string dataName)
        {
            return dataRoot.AddChildData(dataName);
        }

        public virtual void AddChildData(TreeData newData)
        {
            dataRoot.AddChildData(newData, true);
        }

        public virtual void Clear()
        {
            // Children are copied to an array first, because each Remove(true) unlinks a node from
            // the root's list, and changing the list during enumeration would throw.
            TreeData[] arrData = this.dataRoot.ChildDatas.ToArray();
            foreach (var item in arrData)
            {
                // Recursive removal drops each whole subtree from the dictionary through
                // AfterRemove.
                item.Remove(true);
            }
        }

        public int GetNextDataId()
        {
            if (dicData.Count == 0)
            {
                return 1;
            }
            // 未建立数据的ID从数据管理自动分配
            int nextDataID = 1;
            // Returns the smallest positive ID not in use, so freed IDs are reused: with IDs {1,
            // 2, 4} the next is 3. The scan is linear in the number of IDs in use.
            while (this.dicData.ContainsKey(nextDataID))
            {
                nextDataID++;
            }
            return nextDataID;
        }

        public virtual void InsertChildData(TreeData newData, TreeData oldData, bool isBefore)
        {
            this.dataRoot.InsertChildData(newData, oldData, isBefore);
        }

        public bool IsDataExist(int dataId)
        {
            return this.dicData.ContainsKey(dataId);
        }

        /// <summary>
        /// 获取所有数据
        /// </summary>
        /// <param name="dataType">要获取的数据类型，为null时获取全部类型</param>
        /// <returns></returns>
        public TreeData[] GetAllDatas(System.Type dataType = null)
        {
            // Returns every registered node below the root, in pre-order; the root itself is
            // excluded.
            return this.dataRoot.GetChildDatas(dataType);
        }

        /// <summary>
        /// 根据ID获取数据管理器中的数据
        /// </summary>
        /// <param name="dataID">数据ID</param>
        /// <returns></returns>
        public virtual TreeData GetDataByID(int dataID)
        {
            TreeData result = null;
            if (dicData.TryGetValue(dataID, out result))
                return result;
            return null;
        }

        /// <summary>
        /// 为数据管理器添加数据
        /// </summary>
        internal void AddData(TreeData data)
        {
            // A node already registered in this manager keeps its id and entry; one that only
            // carries the manager (set by its constructor) is registered here.
            if (data.DataManager == this && data.Equals(GetDataByID(data.ID)))
                return;
            // Assigns a fresh free ID, replacing any temporary one from AllocateTempID.
            data.SetDataManager(this);
            if (dicData.ContainsKey(data.ID))
            {
                // If a different node already holds this ID, the new node is detached and an
                // exception is thrown; the same node is left as it is.
                if (!dicData[data.ID].Equals(data))
                {
                    data.Remove();
                    throw new System.Exception("ID值为" + data.ID.ToString() + "数据对象在当前数据管理器中已存在！");
                }
                return;
            }
            dicData.Add(data.ID, data);
            // 绑定数据删除时的事件处理
            data.AfterRemove += TreeData_AfterRemove;
            // 存在子级数据时将所有子级数据添加到列表
            foreach (TreeData childData in data.GetChildDatas())
            {
                // Each descendant gets its ID only after the previous entry exists, so a subtree
                // of three nodes receives three distinct IDs.
                childData.SetDataManager(this);
                dicData.Add(childData.ID, childData);
                childData.AfterRemove += TreeData_AfterRemove;
            }
        }

        private void TreeData_AfterRemove(object sender, System.EventArgs e)
        {
            TreeData data = (TreeData)sender;
            // Removes the entry by the sender's current ID, so senders must raise the event before
            // zeroing it. The handler then unsubscribes itself from that node.
            dicData.Remove(data.ID);
            // 解除当前数据对象的删除事件处理
            data.AfterRemove -= TreeData_AfterRemove;
        }

        /// <summary>
        /// Hidden root with a fixed ID of 0 and a fixed name. It refuses a parent, ignores Remove,
        /// and its child methods skip the same-type check, so top-level nodes may be of mixed
        /// types.
        /// </summary>
        private class RootData : TreeData
        {
            public RootData() : base("Root") { }

            public override int ID => 0;

            public override string Name 
            { get => "Root"; set { } }

            /// <summary>
            /// Unlike TreeData.AddChildData, there is no type check here.
            /// </summary>
            public override void AddChildData(TreeData childData, bool recursive = true)
            {
                this.InsertChildData(childData, -1, recursive);
            }

            public override TreeData AddParentData(string dataName)
            {
                throw new System.Exception("根节点不允许添加父级节点数据！");
            }

            public override void InsertChildData(TreeData newData, TreeData oldData, bool isBefore, bool recursive = true)
            {
                int iIndex = this.GetDataIndex(oldData);
                if (!isBefore && iIndex >= 0)
                {
                    iIndex++;
                }
                this.InsertChildData(newData, iIndex, recursive);
            }

            /// <summary>
            /// Left empty, so the root can never be detached or cleared through Remove.
            /// </summary>
            public override void Remove(bool recursive = false)
            {
            }
        }
    }
}
