/*
 * Manages the tree of systems for one speciality category of a project document, building each
 * system as the category's own subtype or as a plain AzSystemBase. The constructor fixes the
 * category and creates the zero system; AddSystem, CreateSystem, ImportFromXml and ReadFromXml
 * then create systems and hang them under the manager or under a parent system. Copy and cut go
 * through a clipboard held in a static field, so every manager instance shares it:
 * SetSystemToClipboard fills it, CanPaste checks it, and PasteSystem uses it. WriteToXml and
 * ReadFromXml use the same SystemItem attributes, and OnProjectSystemChanged sends changes both to
 * event subscribers and to the project document.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Linq;
using RaldaZa.NetExtension.DataEx;
using RaldaZa.AzBase3D.EventArg;

namespace RaldaZa.AzBase3D.BaseData
{
    /// <summary>
    /// 系统构件管理器类
    /// </summary>
    public class AzSystemManager : TreeDataManager, IProjectDocumentXml
    {
        /// <summary>
        /// 表示系统发生改变或增、删、改的事件或不发生改变时数据的委托引用
        /// </summary>
        public delegate void ProjectSystemChangedHandler(object sender, ProjectSystemChangedEventArgs e);

        /// <summary>
        /// 定义系统类型改变或增、删、改的事件或不发生改变时要执行的方法
        /// </summary>
        public event ProjectSystemChangedHandler ProjectSystemChanged;



        #region 属性
        /// <summary>
        /// 获取或设置最近使用的系统，仅支持属于当前管理器的系统对象
        /// </summary>
        public AzSystemBase LatestUseSystem
        {
            get
            {
                return _latestUseSystem;
            }
            set
            {
                // Assigning null leaves the stored system unchanged, and a system owned by another
                // manager throws, so the field only ever holds null or one of this manager's
                // systems.
                if (value == null)
                {
                }
                else if (value.SystemManager.Equals(this))
                    _latestUseSystem = value;
                else
                    throw new Exception("方法参数“systemObj.SystemManager”与当前系统管理器不一致！");
            }
        }

        /// <summary>
        /// 获取最近两次粘贴(剪切)系统的类型是否一致
        /// </summary>
        /// <returns></returns>
        public bool CanPaste
        {
            get
            {
                // An empty clipboard cannot be pasted.
                if (clipboardSystem == null)
                {
                    return false;
                }
                else
                {
                    AzSystemBase system = clipboardSystem.Value;
                    // A system without a manager is checked by mapping its own speciality type to
                    // a category; otherwise the owning manager's category is compared.
                    if (system.SystemManager == null)
                    {
                        if (ComponentMethod.GetSpecialityCategoryByType(system.SpecialityType) != _specialityCategory)
                        {
                            return false;
                        }
                    }
                    else
                    {
                        if (system.SystemManager._specialityCategory != _specialityCategory)
                        {
                            return false;
                        }
                    }
                    // Key is the copy flag, so a copied system may be pasted into any manager of
                    // the same category, but a cut system only into the manager that owns it.
                    if (clipboardSystem.Key || clipboardSystem.Value.SystemManager.Equals(this))
                    {
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                }
            }
        }

        /// <summary>
        /// 获取剪贴板中系统的类型，剪贴板为空时为null
        /// </summary>
        public Type PasteSystemType
        {
            get
            {
                if (clipboardSystem == null)
                    return null;
                else
                    return clipboardSystem.Value.GetType();
            }
        }

        /// <summary>
        /// 工程文档
        /// </summary>
        public IProjectDocument ProjectDocument
        {
            get
            {
                return _projectDocument;
            }
        }

        /// <summary>
        ///获取专业类别
        /// </summary>
        public AzSpecialityCategory SpecialityCategory
        {
            get
            {
                return _specialityCategory;
            }
        }

        /// <summary>
        /// 获取系统管理器的零系统(包含全部系统的系统)
        /// </summary>
        public AzSystemBase ZeroSystem
        {
            get
            {
                return _zeroSystem;
            }
        }
        #endregion

        #region 构造函数
        /// <summary>
        /// 构造当前类的新实例
        /// </summary>
        /// <param name="projectDocuemnt">工程文档</param>
        /// <param name="specialityCategory">专业类别</param>
        public AzSystemManager(IProjectDocument projectDocuemnt, AzSpecialityCategory specialityCategory)
        {
            // Both checks run before any field is set, so a rejected call builds no zero system.
            if (projectDocuemnt == null)
            {
                throw new Exception("构造函数参数“projectDocuemnt”不能为Nothing(C#为null)！");
            }
            if (specialityCategory == AzSpecialityCategory.未定义)
            {
                throw new Exception("构造函数参数“specialityCategory”不能为“AzSpecialityCategory.未定义”，必须为具体的专业类别！");
            }

            _projectDocument = projectDocuemnt;
            _specialityCategory = specialityCategory;
            // The zero system's subtype follows the category; a category not listed in the switch
            // leaves _zeroSystem null.
            switch (_specialityCategory)
            {
                case AzSpecialityCategory.电气工程:
                    _zeroSystem = new ElectricProjectSystem(this);
                    break;
                case AzSpecialityCategory.水暖工程:
                    _zeroSystem = new PlumbingProjectSystem(this);
                    break;
                case AzSpecialityCategory.通风空调:
                    _zeroSystem = new HvacProjectSystem(this);
                    break;
            }
        }
        #endregion

        #region 方法
        #region 继承
        /// <summary>
        /// 添加子成员,返回添加的成员
        /// </summary>
        /// <param name="systemName">数据名</param>
        public override TreeData AddChildData(string systemName)
        {
            // The string overload cannot pick a system subtype or an id, so callers use AddSystem
            // or AddChildData(TreeData) instead.
            throw new Exception("该方法继承自“AzData.TreeDataManager”，对当前类无效！");
        }

        /// <summary>
        /// 添加新组系统，返回添加的组系统
        /// </summary>
        /// <param name="systemId">系统唯一ID号</param>
        /// <param name="systemName">系统名称</param>
        public AzSystemBase AddSystem(int systemId, string systemName)
        {
            // A duplicate id throws ArgumentException before any system is built.
            if (IsDataExist(systemId))
            {
                throw new ArgumentException(string.Format("当前管理器已存在ID为“{0}”对应的系统！", systemId));
            }

            //组
            AzSystemBase azSystem = null;
            switch (SpecialityCategory)
            {
                case AzSpecialityCategory.电气工程:
                    azSystem = new ElectricProjectSystem(this, systemName, systemId);
                    break;
                case AzSpecialityCategory.水暖工程:
                    azSystem = new PlumbingProjectSystem(this, systemName, systemId);
                    break;
                case AzSpecialityCategory.通风空调:
                    azSystem = new HvacProjectSystem(this, systemName, systemId);
                    break;
            }
           // Calls the base method directly because the new system is already known to be an
           // AzSystemBase.
           base.AddChildData(azSystem);
            return azSystem;
        }

        /// <summary>
        /// 添加新成员
        /// </summary>
        /// <param name="newData">新成员</param>
        public override void AddChildData(TreeData newData)
        {
            // Only AzSystemBase objects enter the tree, which is what lets GetAllDatas cast every
            // item it gets back.
            if (newData is AzSystemBase)
                base.AddChildData(newData);
            else
                throw new Exception("方法参数“newData”无法转换为“AzData.AzSystemBase”，安装系统管理器只允许添加派生自“AzData.AzSystemBase”类型的数据！");
        }

        /// <summary>
        /// 创建新系统 (不建立系统构件之间的父子关系)
        /// </summary>
        public virtual AzSystemBase CreateSystem()
        {
            // The new system gets a default name for its category and the next free id, but it is
            // not attached to the tree; PasteSystem attaches it afterwards.
            AzSystemBase azSystem = null;
            switch (SpecialityCategory)
            {
                case AzSpecialityCategory.电气工程:
                    azSystem = new ElectricProjectSystem(this, "W1", GetNextDataId());
                    break;
                case AzSpecialityCategory.水暖工程:
                    azSystem = new PlumbingProjectSystem(this, "JS1", GetNextDataId());
                    break;
                case AzSpecialityCategory.通风空调:
                    azSystem = new HvacProjectSystem(this, "SF1", GetNextDataId());
                    break;
            }
            return azSystem;
        }

        /// <summary>
        /// 方法已重写
        /// </summary>
        public AzSystemBase[] GetAllDatas(bool getDeleted = true)
        {
            List<AzSystemBase> lisSystem = new List<AzSystemBase>();
            // With getDeleted true, systems flagged IsDelete are returned as well; WriteToXml
            // relies on this so that deleted systems are still saved.
            if (getDeleted)
            {
                foreach (AzSystemBase system in base.GetAllDatas(null))
                {
                    lisSystem.Add(system);
                }
            }
            else
            {
                foreach (AzSystemBase system in base.GetAllDatas(null))
                {
                    if (!system.IsDelete)
                    { lisSystem.Add(system); }
                }
            }
            return lisSystem.ToArray();
        }

        /// <summary>
        /// 根据Id号查找系统(未找到返回零系统)
        /// </summary>
        /// <param name="dataID">查找的Id号</param>
        public AzSystemBase GetDataByID(int dataID)
        {
            AzSystemBase system = (AzSystemBase)base.GetDataByID(dataID);
            // A missing id returns the zero system instead of null.
            if (system == null)
                return _zeroSystem;
            else
                return system;
        }
        
        /// <summary>
        /// 插入新成员
        /// </summary>
        /// <param name="newData">新成员</param>
        /// <param name="oldData">相对成员</param>
        /// <param name="isBefore">是否插入到指定成员之前</param>
        public override void InsertChildData(TreeData newData, TreeData oldData, bool isBefore)
        {
            // Inserting goes through a parent system's InsertChildData, as PasteSystem does, not
            // through the manager.
            throw new Exception("该方法在当前类无效！");
        }

        /// <summary>
        /// 从节点中加载所有系统数据
        /// </summary>
        public void ImportFromXml(XmlElement nodeData)
        {
            int iTempDataID, iID, pID, cpId;
            // dicSysId maps each new id to its system, and dicSysIII maps an id from the file to
            // the new id that system received.
            Dictionary<int, AzSystemBase> dicSysId = new Dictionary<int, AzSystemBase>();
            Dictionary<int, int> dicSysIII = new Dictionary<int, int>();
            
            foreach (XmlElement node in nodeData.ChildNodes)
            {
                // Each imported system gets a fresh id and does not keep the ID stored in the
                // file, so imported data cannot clash with systems already present.
                iTempDataID = GetNextDataId();
                AzSystemBase system = null;
                string sysName = node.GetAttribute("Name");
                // A SystemType of "未定义" yields a plain AzSystemBase; any other node becomes the
                // category's subtype.
                if (node.GetAttribute("SystemType") == "未定义")
                {
                    system = new AzSystemBase(this, sysName, iTempDataID);
                }
                else if (SpecialityCategory == AzSpecialityCategory.电气工程)
                {
                    system = new ElectricProjectSystem(this, sysName, iTempDataID);
                }
                else if (SpecialityCategory == AzSpecialityCategory.水暖工程)
                {
                    system = new PlumbingProjectSystem(this, sysName, iTempDataID);
                }
                else
                {
                    system = new HvacProjectSystem(this, sysName, iTempDataID);
                }
                system.ReadFromXml(node);
                iID = Convert.ToInt32(node.GetAttribute("ID"));
                pID = Convert.ToInt32(node.GetAttribute("Pid"));

                // A duplicate ID in the file makes Dictionary.Add throw.
                dicSysIII.Add(iID, iTempDataID);
                dicSysId.Add(system.ID, system);
                // The parent is found by turning Pid into its new id. For example, if the node
                // with file ID 3 received id 12, a later node with Pid 3 is added under system 12.
                // A node whose parent has not appeared yet, or has no parent in the file, is added
                // at the top level.
                if (dicSysIII.TryGetValue(pID,out cpId) && dicSysId.ContainsKey(cpId))
                    dicSysId[cpId].AddChildData(system, true);
                else
                    base.AddChildData(system);
            }
        }

        /// <summary>
        /// 设置系统剪贴板，返回操作是否成功
        /// </summary>
        /// <param name="systemData">包含的系统对象</param>
        /// <param name="isCopy">是否复制</param>
        public bool SetSystemToClipboard(AzSystemBase systemData, bool isCopy)
        {
            // The clipboard is cleared first, so a rejected call leaves it empty rather than
            // keeping the previous entry.
            clipboardSystem = null;
            //当新的系统数据不为空且不匹配当前管理器时返回false
            if (systemData == null || !systemData.SystemManager.Equals(this))
            {
                return false;
            }
            // The key stores isCopy: true for copy, false for cut.
            clipboardSystem = new KeyValuePairEx<bool, AzSystemBase>(isCopy, systemData);
            return true;
        }

        /// <summary>
        /// 将剪贴板中的系统粘贴到当前系统处，返回粘贴的系统(失败时返回null)
        /// </summary>
        /// <param name="curSystem">当前系统</param>
        /// <param name="isBefore">粘贴的位置。True表示当前系统之前，False表示当前系统之后</param>
        public AzSystemBase PasteSystem(AzSystemBase curSystem, bool isBefore = true)
        {
            if (clipboardSystem == null)
            {
                return null;
            }
            // Only systems from a manager of the same speciality category can be pasted.
            if (clipboardSystem.Value.SystemManager._specialityCategory != _specialityCategory)
            {
                return null;
            }
            else
            {
                AzSystemBase pSystem = null;                        //定义的粘贴的系统模板
                // dicTree maps each source system to its copy, so a copied child can find its
                // parent's copy.
                Dictionary<TreeData, TreeData> dicTree = new Dictionary<TreeData, TreeData>();      //定义剪切板关联

                //获取粘贴系统还是复制后的系统
                if (clipboardSystem.Key)
                {
                    // A plain AzSystemBase is copied into a new plain system with id 0, while a
                    // subtype gets a new system with the next id from CreateSystem; CopyFrom then
                    // copies the source's data.
                    if (clipboardSystem.Value.GetType() == typeof(AzSystemBase))
                    {
                        pSystem = new AzSystemBase(this, clipboardSystem.Value.Name, 0);
                    }
                    else
                    {
                        pSystem = CreateSystem();
                    }
                    pSystem.CopyFrom(clipboardSystem.Value);
                    dicTree.Add(clipboardSystem.Value, pSystem);
                }
                else
                {
                    // For a cut, the original object itself is moved.
                    pSystem = clipboardSystem.Value;
                }

                //对系统进行插入操作
                Type type1 = curSystem.GetType();
                // If the target has the same type as the clipboard system, the pasted system
                // becomes a sibling, placed before or after the target according to isBefore.
                if (type1 == PasteSystemType)
                {
                    curSystem.Parent.InsertChildData(pSystem, curSystem, isBefore, true);
                }
                else if (PasteSystemType != typeof(AzSystemBase) && (curSystem.ChildDatas.Count == 0 || curSystem.ChildDatas[0].GetType() == PasteSystemType))
                {
                    curSystem.AddChildData(pSystem, true);
                }
                else
                {
                    return null;
                }

                //当是复制系统时遍历数据从子级开始粘贴系统
                if (clipboardSystem.Key)
                {
                    // Each child's parent is looked up in dicTree, so a parent must be copied
                    // before its children; deleted children are skipped.
                    TreeData[] arrData = clipboardSystem.Value.GetChildDatas();
                    //遍历子成员
                    foreach (AzSystemBase system in arrData)
                    {
                        if (system.IsDelete)
                        {
                            continue;
                        }
                        AzSystemBase pNext;

                        if (system.GetType() == typeof(AzSystemBase))
                        {
                            pNext = new AzSystemBase(this, system.Name, 0);
                        }
                        else
                        {
                            pNext = CreateSystem();
                        }
                        pNext.CopyFrom(system);
                        dicTree.Add(system, pNext);
                        dicTree[system.Parent].AddChildData(pNext, true);
                    }
                }
                else
                {
                    // A cut empties the clipboard so it can be pasted only once, while a copy
                    // stays and can be pasted again.
                    clipboardSystem = null;
                }
                return pSystem;
            }
        }

        /// <summary>
        /// 从文档加载数据
        /// </summary>
        public virtual void ReadFromXml(XmlElement nodeData)
        {
            int iID, pID;
            Dictionary<int, AzSystemBase> dicSysId = new Dictionary<int, AzSystemBase>();

            // Unlike ImportFromXml, the ids stored in the file are kept, so a Pid is looked up
            // directly among the systems already read.
            foreach (XmlElement node in nodeData.ChildNodes)
            {
                iID = Convert.ToInt32(node.GetAttribute("ID"));
                pID = Convert.ToInt32(node.GetAttribute("Pid"));
                AzSystemBase system = null;
                string sysName = node.GetAttribute("Name");

                // A node whose SystemType is "未定义", or that has five attributes or fewer, is read
                // as a plain AzSystemBase.
                if (node.GetAttribute("SystemType") == "未定义" || node.Attributes.Count <= 5)
                {
                    system = new AzSystemBase(this, sysName, iID);
                }
                else if (SpecialityCategory == AzSpecialityCategory.电气工程)
                {
                    system = new ElectricProjectSystem(this, sysName, iID);
                }
                else if (SpecialityCategory == AzSpecialityCategory.水暖工程)
                {
                    system = new PlumbingProjectSystem(this, sysName, iID);
                }
                else
                {
                    system = new HvacProjectSystem(this, sysName, iID);
                }
                system.ReadFromXml(node);

                dicSysId.Add(iID, system);

                // A child is attached only if its parent appeared earlier in the file; otherwise
                // it goes to the top level.
                if (dicSysId.ContainsKey(pID))
                    dicSysId[pID].AddChildData(system, true);
                else
                    base.AddChildData(system);
            }

            // The category is read after the systems have been built, so their subtypes come from
            // the category the manager already had; a value that fails to parse, or parses as 未定义,
            // keeps the current category.
            AzSpecialityCategory category = AzSpecialityCategory.未定义;
            if (Enum.TryParse<AzSpecialityCategory>(nodeData.GetAttribute("SpecialityCategory"), out category))
            {
                if (category != AzSpecialityCategory.未定义)
                {
                    _specialityCategory = category;
                }
            }

            int iLatestUseId = 0;
            int.TryParse(nodeData.GetAttribute("LatestUseSystemId"), out iLatestUseId);
            // A missing value or "0" leaves the latest system unchanged; an id that is not found
            // gives the zero system, because GetDataByID falls back to it.
            if (iLatestUseId > 0)
            {
                _latestUseSystem = this.GetDataByID(iLatestUseId);
            }
        }

        /// <summary>
        /// 将当前对象写入xmlNode节点，并返回
        /// </summary>
        /// <param name="nodeParent">父级节点</param>
        public virtual XmlElement WriteToXml(XmlElement nodeParent)
        {
            // Writes the SpecialityCategory and LatestUseSystemId attributes that ReadFromXml
            // reads back, and stores "0" when there is no latest system.
            XmlElement node = nodeParent.OwnerDocument.CreateElement("SystemItem");
            node.SetAttribute("SpecialityCategory", _specialityCategory.ToString());
            if (LatestUseSystem == null)
                node.SetAttribute("LatestUseSystemId", "0");
            else
                node.SetAttribute("LatestUseSystemId", LatestUseSystem.ID.ToString());

            // Each system, deleted ones included, appends its own child element to the SystemItem
            // node.
            foreach (AzSystemBase system in GetAllDatas(true))
            {
                system.WriteToXml(node);
            }
            nodeParent.AppendChild(node);
            return node;
        }
        #endregion

        /// <summary>
        /// 在设置为工程的ProjectSystemChanged属性时，引发关联事件
        /// </summary>
        /// <param name="e">包含被改变的当前系统数据</param>
        protected internal void OnProjectSystemChanged(ProjectSystemChangedEventArgs e)
        {
            // The project document is notified even when the event has no subscribers.
            if (ProjectSystemChanged != null)
            {
                ProjectSystemChanged(this, e);
            }
            ProjectDocumentExtensibleEventArgs args = new ProjectDocumentExtensibleEventArgs(ProjectDocumentExtensibleEventType.ProjectSystemChanged, e);
            _projectDocument.NotifyExecuteExtensibleEvent(args);//通知工程文档进行相应的数据操作以外的操作
        }
        #endregion


        #region 私有字段

        /// <summary>
        /// Created once in the constructor, and what GetDataByID returns when an id is not found.
        /// </summary>
        private readonly AzSystemBase _zeroSystem;

        /// <summary>
        /// Set by the constructor, and changed later only by ReadFromXml.
        /// </summary>
        private AzSpecialityCategory _specialityCategory = AzSpecialityCategory.未定义;

        /// <summary>
        /// Static, so a copy or cut made in one manager is visible to every manager; the bool key
        /// marks a copy, and null means the clipboard is empty.
        /// </summary>
        private static KeyValuePairEx<bool, AzSystemBase> clipboardSystem;

        private AzSystemBase _latestUseSystem;

        /// <summary>
        /// 工程实例
        /// </summary>
        private readonly IProjectDocument _projectDocument;
        #endregion
    }
}
