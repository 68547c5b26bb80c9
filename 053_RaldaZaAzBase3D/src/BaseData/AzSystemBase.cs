/*
 * Models one node of a system tree owned by an AzSystemManager. Each node carries an id, a name, a
 * speciality and a system type, and the public setters report changes through the manager's
 * OnProjectSystemChanged. The constructor takes an id from the manager when none is given. For
 * derived node types it also picks a default speciality and system type from the manager's
 * speciality category. AddChildData and InsertChildData accept only nodes of the same manager,
 * while Delete and Remove flag nodes as deleted and move them under the manager. WriteToXml stores
 * the name, system type and delete flag, and ReadFromXml rebuilds the speciality from the stored
 * system type.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using RaldaZa.AzBase3D.AzTypeConvert;
using RaldaZa.AzBase3D.EventArg;
using RaldaZa.NetExtension;				// 调用NetExtension.dll
using RaldaZa.NetExtension.AttributeEx;
using RaldaZa.NetExtension.DataEx;

namespace RaldaZa.AzBase3D.BaseData
	{
	/// <summary>
	/// 专业系统类
	/// </summary>
	[TypeConverter(typeof(PropertySorter))]
	public class AzSystemBase : TreeData
		{
		#region==========字段============
		/// <summary>
		/// Set in the constructor from the argument or from the manager's counter;
		/// ConvertToZeroSystem resets it to 0, and ReadFromXml does not touch it.
		/// </summary>
		private int _id;
		/// <summary>指示当前系统是否删除</summary>
		private bool _isDelete;
		/// <summary>
		/// Both type fields stay 未定义 for an exact AzSystemBase; derived nodes get defaults in the
		/// constructor.
		/// </summary>
		private AzSystemType _systemType = AzSystemType.未定义;
		private AzSpecialityType _specialityType = AzSpecialityType.未定义;
		#endregion
		#region==========属性============
		/// <summary>获取系统的标识值</summary>
		[Browsable(false)]
		public override int ID
			{
			get
				{
				return _id;
				}
			}

		/// <summary>指示当前系统是否是基本系统类型（注意只有根节点为基本系统类型）。</summary>
		[Browsable(false)]
		public bool IsBaseType
			{
			get
				{
				// Compares the runtime type, so any subclass instance gives false. GetType already
				// reports the derived type inside the base constructor, where this property is
				// also used.
				return GetType() == typeof(AzSystemBase);
				}
			}

		/// <summary>获取标识是否删除。</summary>
		[Browsable(false)]
		public bool IsDelete
			{
			get
				{
				return _isDelete;
				}
			}

		/// <summary>指示系统的名称文本值</summary>
		[Category("常规")]
		[DisplayName("系统名称")]
		[Description("指示系统的名称文本值。")]
		[PropertyOrder(1)]
		public override string Name
			{
			get
				{
				return base.Name;
				}
			set
				{
				// Blank or whitespace names throw before the base name changes, so no change event
				// is raised for them.
				if(string.IsNullOrWhiteSpace(value))
					throw new Exception("系统名称不能为空！");

				base.Name = value;

				//执行成功后发生项目特征改变事件
				if(SystemManager != null)
					SystemManager.OnProjectSystemChanged(new ProjectSystemChangedEventArgs(this, ProjectSystemPropertyType.Name));
				}
			}

		/// <summary>指示当前系统所属的专业类型。</summary>
		[Category("常规")]
		[DisplayName("专业类型")]
		[Description("指示当前系统所属的专业类型，该值根据系统类型自动指定。")]
		[PropertyOrder(2)]
		[TypeConverter(typeof(AzSpecialityConvert))]
		public virtual AzSpecialityType SpecialityType
			{
			get
				{
				return _specialityType;
				}
			set
				{
				_specialityType = value;
				// Changing the speciality resets the system type to the first entry GetSystemTypes
				// returns for it, so a previously chosen system type is replaced.
				_systemType = ComponentMethod.GetSystemTypes(value)[0];
				//执行成功后发生项目特征改变事件
				if(SystemManager != null)
					SystemManager.OnProjectSystemChanged(new ProjectSystemChangedEventArgs(this, ProjectSystemPropertyType.SpecialityType));
				}
			}

		/// <summary>获取系统树的管理者。</summary>
		[Browsable(false)]
		public AzSystemManager SystemManager
			{
			get
				{
				// A direct cast in which null stays null; each setter therefore checks
				// SystemManager before raising its event.
				return (AzSystemManager) DataManager;
				}
			}

		/// <summary>系统类型。</summary>
		[Category("常规")]
		[DisplayName("系统类型")]
		[Description("指示当前系统的类型。")]
		[PropertyOrder(3)]
		[TypeConverter(typeof(AzSystemConvert))]
		public virtual AzSystemType SystemType
			{
			get
				{
				return _systemType;
				}
			set
				{
				//判断判断系统类型是否属专属类型
				if(value == AzSystemType.未定义)
					return;

				// This setter never changes the speciality. To pick a system type of another
				// speciality, set SpecialityType first; otherwise the mismatch throws and the old
				// value stays.
				AzSpecialityType speciality = ComponentMethod.GetSpecialityTypeBySystem(value);
				if(speciality == _specialityType)
					{
					_systemType = value;
					//执行成功后发生项目特征改变事件
					if(SystemManager != null)
						SystemManager.OnProjectSystemChanged(new ProjectSystemChangedEventArgs(this, ProjectSystemPropertyType.SystemType));
					}
				else
					{
					throw new Exception("系统类型“" + value.ToString() + "”不属于“" + _specialityType.ToString() + "”专业！");
					}
				}
			}
		#endregion
		#region==========构造函数============

		/// <summary>系统构造函数。</summary>
		public AzSystemBase(AzSystemManager systemManager, string systemName, int id = 0)
			: base(systemName)
			{
			//==========参数检测==========
			//系统管理者
			if(systemManager == null)
				{
				throw new ArgumentNullException("构造函数参数“systemManager”不能为Nothing(C#为null)！");
				}
			//系统名称
			if(string.IsNullOrWhiteSpace(systemName))
				{
				throw new ArgumentNullException("构造函数参数“systemName”不能为空！");
				}
			//==========参数检测完毕==========

			//设置系统id
			if(id <= 0)
				_id = systemManager.GetNextDataId();
			else
				_id = id;

			//设置系统管理者
			SetDataManager(systemManager);

			// Only derived node types get defaults; an exact AzSystemBase, as created by
			// AddParentData, keeps 未定义. A category outside the three cases also leaves both fields
			// 未定义.
			if(!IsBaseType)
				{
				switch(systemManager.SpecialityCategory)
					{
					case AzSpecialityCategory.电气工程:
						_specialityType = AzSpecialityType.强电;
						_systemType = AzSystemType.照明插座;
						break;
					case AzSpecialityCategory.水暖工程:
						_specialityType = AzSpecialityType.给排水;
						_systemType = AzSystemType.给水;
						break;
					case AzSpecialityCategory.通风空调:
						_specialityType = AzSpecialityType.空调风;
						_systemType = AzSystemType.新风;
						break;
					}
				}
			}
		#endregion
		#region==========公共方法============

		/// <summary>在当前数据中添加子结点。</summary>
		public override TreeData AddChildData(string dataName)
			{
			AzSystemBase systemData = null;
			// The concrete subclass depends on the manager's category, and each new node gets a
			// fresh id. An unknown category returns null and adds nothing.
			switch(SystemManager.SpecialityCategory)
				{
				case AzSpecialityCategory.电气工程:
					systemData = new ElectricProjectSystem(SystemManager, dataName, SystemManager.GetNextDataId());
					break;
				case AzSpecialityCategory.水暖工程:
					systemData = new PlumbingProjectSystem(SystemManager, dataName, SystemManager.GetNextDataId());
					break;
				case AzSpecialityCategory.通风空调:
					systemData = new HvacProjectSystem(SystemManager, dataName, SystemManager.GetNextDataId());
					break;
				default:
					return null;
				}

			// Calls the base overload directly, skipping the same-manager check of the override
			// below, since the node was built with this node's manager.
			base.AddChildData(systemData, true);
			return systemData;
			}

		/// <summary>在当前系统中添加指定的子系统。</summary>
		public override void AddChildData(TreeData systemData, bool recursive = true)
			{
			if(systemData is AzSystemBase)
				{
				// Managers are compared with Equals: a node of another manager, or any TreeData
				// that is not an AzSystemBase, throws instead of being added.
				var systemObj = (AzSystemBase) systemData;
				//检查系统是否来自同一个系统管理
				if((systemObj.SystemManager).Equals(SystemManager))
					base.AddChildData(systemData, recursive);
				else
					throw new Exception("要添加的系统对象所属的系统管理器与当前系统的系统管理器不一致！");
				}
			else
				{
				throw new Exception("方法参数“childData”的类型必须为“AzData.AzSystemBase”或其派生类！");
				}
			}

		/// <summary>在当前数据中添加父结点。</summary>
		public override TreeData AddParentData(string dataName)
			{
			var systemManager = SystemManager;
			// The new parent is an exact AzSystemBase, so it gets no default speciality or system
			// type.
			var systemData = new AzSystemBase(systemManager, dataName, systemManager.GetNextDataId());
			base.AddParentData(systemData);
			return systemData;
			}

		/// <summary>克隆当前系统对象。</summary>
		public virtual AzSystemBase Clone()
			{
			var newSystem = new AzSystemBase();
			// Built with the protected constructor, then filled by the virtual CopyFrom.
			newSystem.CopyFrom(this);
			return newSystem;
			}

		/// <summary>拷贝其他系统对象数据。</summary>
		public virtual void CopyFrom(AzSystemBase otherSystem)
			{
			Name = otherSystem.Name;
			// Speciality must come first, because its setter resets the system type and the
			// SystemType setter then checks the copied type against that speciality. In the
			// reverse order, a type from another speciality would throw.
			SpecialityType = otherSystem._specialityType;
			SystemType = otherSystem._systemType;
			}

		/// <summary>执行删除系统，构件转移到父系统中，防止没有构件</summary>
		public void Delete()
			{
			// The flag is set before the sibling check below, so this node counts as deleted
			// there; an exact AzSystemBase only gets the flag.
			_isDelete = true;

			//基本系统类型不转移
			if(GetType() == typeof(AzSystemBase))
				return;
			
			//检查同级系统是否都已删除
			foreach(AzSystemBase system in Parent.ChildDatas)
				{
				//有未删除的兄弟系统则返回
				if (system.IsDelete == false)
					return;
				}
			//此时所有兄弟系统都已删除则将其转移至系统管理者中
			var test = Parent.ChildDatas;
			// Once every sibling is flagged, all of them move under the manager. A snapshot array
			// is iterated because each move may change the parent's child list.
			TreeData[] arrayData = test.ToArray();
			foreach (AzSystemBase system in arrayData)
				SystemManager.AddChildData(system);
			}

		/// <summary>获取父系统数组。</summary>
		public AzSystemBase[] GetParentSystems()
			{
			var parentDatas = new List<TreeData>();
			TreeData parentData = this;

			// Walks upward while the parent is still a system; a null or non-system parent ends
			// the walk. The nearest parent is collected first.
			while(parentData.Parent != null && parentData.Parent is AzSystemBase)
				{
				parentDatas.Add(parentData.Parent);
				parentData = parentData.Parent;
				}

			//数组为空时不返回null
			if(parentDatas.Count == 0)
				{
				// A node without a system parent gets an empty array rather than null.
				var emptyArray = new AzSystemBase[0];
				return emptyArray;
				}

			//设置数据
			int index = parentDatas.Count - 1;
			// Fills from the end to reverse the order, so the root comes first. For C under B
			// under A, the list is [B, A] and the result is [A, B].
			var systems = new AzSystemBase[parentDatas.Count];
			foreach(AzSystemBase system in parentDatas)
				{
				systems[index] = system;
				index--;
				}
			return systems;
			}

		/// <summary>在当前系统中插入指定的子系统。</summary>
		public override void InsertChildData(TreeData newData, TreeData oldData, bool isBefore, bool recursive = true)
			{
			if(newData is AzSystemBase)
				{
				var systemObj = (AzSystemBase) newData;
				if((systemObj.SystemManager).Equals(SystemManager))
					base.InsertChildData(newData, oldData, isBefore, recursive);
				else
					throw new Exception("要插入的系统对象所属的系统管理器与当前系统的系统管理器不一致！");
				}
			else
				throw new Exception("方法参数“childData”的类型必须为“AzData.AzSystemBase”或其派生类！");
			}

		/// <summary>
		/// 获取下一个系统名称
		/// </summary>
		/// <param name="excludeDeleted">是否排除已删除的兄弟系统.</param>
		/// <returns></returns>
		public string GetNextSystemName(bool excludeDeleted = false)
			{
			// The set holds the sibling names, this node's own among them; deleted siblings are
			// left out when excludeDeleted is true. With no parent, only the own name is checked.
			var siblingNames = new HashSet<string>();
			//计算兄弟系统集合
			if(Parent == null)
				{
				siblingNames.Add(Name);
				}
			else
				{
				foreach(AzSystemBase systemData in Parent.ChildDatas)
					{
					if(excludeDeleted && systemData._isDelete)
						continue;
					siblingNames.Add(systemData.Name);
					}
				}
			//计算下一个系统名称
			int i = 1;
			// Strips trailing digits to get the prefix, then counts up from 1 until the name is
			// free. For name 'WL3' with siblings WL1 and WL3, the prefix is 'WL' and the result is
			// 'WL2'.
			var prefix = System.Text.RegularExpressions.Regex.Replace(Name, @"\d*$", "");
			while(siblingNames.Contains(prefix + i))
				{
				i++;
				}
			return prefix + i;
			}

		/// <summary>从树内删除当前数据。并指示是否同时删除子结点。</summary>
		/// <param name="recursive">指示是否同时删除子结点。</param>
		public override void Remove(bool recursive = false)
			{
			Type systemType = GetType();

			if (!recursive)
				base.Remove(false);
			else if (!(!recursive && ChildDatas.Count != 0 && systemType != ChildDatas[0].GetType() && Parent !=null)
			         || !(Parent.ChildDatas.Count>1))
				{
				// On recursive removal, each derived system returned by GetChildDatas(null) is
				// flagged through Delete and moved under the manager before the base removes this
				// node. Exact AzSystemBase nodes are skipped.
				foreach (AzSystemBase data in GetChildDatas(null))
					{
					//跳过基类
					if (data.GetType() == typeof(AzSystemBase))
						continue;
					//标记删除子系统
					data.Delete();
					//将子系统移至系统管理者中
					SystemManager.AddChildData(data);
					}
				base.Remove(recursive);
				}
			else
				base.Remove(true);
			}

		/// <summary>把当前系统转换为零级系统。</summary>
		protected void ConvertToZeroSystem()
			{
			// base.Name bypasses the blank check and the change event of the Name setter.
			_id = 0;
			base.Name = "未定义";
			}

		/// <summary>从指定的Xml节点中获取对象数据。</summary>
		/// <param name="nodeData">存储系统数据的系统节点。</param>
		public virtual void ReadFromXml(System.Xml.XmlElement nodeData)
			{
			// Only the name, system type and delete flag are read, and base.Name skips the change
			// event.
			base.Name = nodeData.GetAttribute("Name");
			//专业系统
			Enum.TryParse(nodeData.GetAttribute("SystemType"), out _systemType);
			_specialityType = ComponentMethod.GetSpecialityTypeBySystem(_systemType);
			// A missing or unparsable flag becomes false.
			bool.TryParse(nodeData.GetAttribute("IsDelete"), out _isDelete);
			}

		/// <summary>构造函数。</summary>
		protected AzSystemBase()
			{
			Name = "未命名";
			}

		/// <summary>设置专业属性。</summary>
		/// <param name="speciality">指定的专业属性。</param>
		protected void SetSpeciality(AzSpecialityType speciality)
			{
			_specialityType = speciality;
			// Same rule as the SpecialityType setter (first system type of the speciality), but no
			// change event is raised.
			_systemType = ComponentMethod.GetSystemTypes(speciality)[0];
			}

		/// <summary>将当前对象数据写入到Xml节点中。</summary>
		/// <param name="nodeParent">父节点。</param>
		/// <returns>返回系统节点。</returns>
		protected internal virtual System.Xml.XmlElement WriteToXml(System.Xml.XmlElement nodeParent)
			{
			System.Xml.XmlElement nodeSystem = nodeParent.OwnerDocument.CreateElement("System");
			nodeSystem.SetAttribute("ID", ID.ToString());
			// ID and Pid are written as attributes, but ReadFromXml reads neither of them.
			nodeSystem.SetAttribute("Pid", base.ParentID.ToString());
			nodeSystem.SetAttribute("Name", Name);

			nodeSystem.SetAttribute("SystemType", SystemType.ToString());

			nodeSystem.SetAttribute("IsDelete", IsDelete.ToString());
			// The element is attached to nodeParent before it is returned, so callers can keep
			// adding to it.
			nodeParent.AppendChild(nodeSystem);

			return nodeSystem;
			}
		#endregion
		}
	}
