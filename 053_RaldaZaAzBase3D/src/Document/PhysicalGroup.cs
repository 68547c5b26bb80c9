/*
 * Builds a tree of quantity groups from component quantity items. CreateGroup checks the grouping
 * levels for duplicates, places every item on a root node, and GroupComponentQuantity then splits
 * a node's items by its first remaining level into child nodes, which repeat the process with the
 * following levels. A level may hold several parameters, applied in order: floor, region and
 * system splits take all items, while a property split leaves items lacking that property for the
 * next parameter in the level and finally for a catch-all child. Items are moved rather than
 * copied, so a split node's own list is emptied as its children fill.
 */
using RaldaZa.NetExtension.DataEx;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;

namespace RaldaZa.AzBase3D.Document
{
	/// <summary>
	/// 工程量物理分组类型。
	/// </summary>
	public class PhysicalGroup : TreeData
	{
		/// <summary>
		/// 节点数据存储成员。
		/// </summary>
		private readonly List<ComponentQuantity> lisQuantityItem = new List<ComponentQuantity>();

		/// <summary>
		/// 当前组别的分组参数。
		/// </summary>
		public PhysicalGroupParameter Group { get { return _group; } }

		/// <summary>
		/// 当前分组包含的子级分组参数集合。
		/// </summary>
		public ReadOnlyCollection<ReadOnlyCollection<PhysicalGroupParameter>> ChildGroup { get { return _childGroups; } }

		/// <summary>
		/// 当前分组包含的工程量数据项集合。
		/// </summary>
		public ReadOnlyCollection<ComponentQuantity> QuantityItem { get { return _quantityItem; } }

		/// <summary>
		/// 使用指定的分组参数和工程量构件数据创建树节点分组树。
		/// </summary>
		/// <param name="groupParameters">根级构件的工程量分组参数集合。</param>
		/// <param name="quantityDatas">需要分组的构件工程量数据集合。</param>
		/// <param name="dicProperties">构件属性字典表。</param>
		/// <returns>分组树的根节点。</returns>
		public static PhysicalGroup CreateGroup(IEnumerable<IEnumerable<PhysicalGroupParameter>> groupParameters
			, IEnumerable<ComponentQuantity> quantityDatas, Dictionary<int, Dictionary<string, string>> dicProperties)
		{
			//①参数验证
			if (groupParameters == null) throw new Exception("构造函数参数“groupParameters”不能为null！");
			if (quantityDatas == null) throw new Exception("构造函数参数“quantityDatas”不能为null！");
			//②重复的分组去除
			List<ReadOnlyCollection<PhysicalGroupParameter>> lisChilds = new List<ReadOnlyCollection<PhysicalGroupParameter>>();
			// Keys are parameter texts such as "[Floor,]" or "[Property,材质]", collected across all
			// levels, so a parameter may not appear twice anywhere, even in different levels; a
			// repeat throws.
			HashSet<string> setGroupItem = new HashSet<string>();
			foreach(IEnumerable<PhysicalGroupParameter> item in groupParameters)
			{
				foreach (PhysicalGroupParameter currItem in item)
				{
					string groupItemStr = currItem.ToString();
					if (setGroupItem.Contains(groupItemStr))
						throw new Exception("构造函数参数“groupItem”中分组数据“" + groupItemStr + "”重复！");
					setGroupItem.Add(groupItemStr);
				}
				// The inner sequence is enumerated a second time here. Dropping empty levels keeps
				// the leftover-naming step in GroupComponentQuantity from running on a level that
				// has no parameters.
				PhysicalGroupParameter[] uniqueItem = item.ToArray();
				if (uniqueItem.Length > 0)
				{
					lisChilds.Add(new ReadOnlyCollection<PhysicalGroupParameter>(uniqueItem));
				}
			}
			//③临时组
			PhysicalGroup tempGroup = new PhysicalGroup(new PhysicalGroupParameter(QuantityGroupType.None), lisChilds.ToArray());
			// The root carries a None parameter and all levels as its child levels; every item
			// starts here, and GroupComponentQuantity moves the items down.
			tempGroup.lisQuantityItem.AddRange(quantityDatas);
			tempGroup.GroupComponentQuantity(dicProperties);
			return tempGroup;
		}

		/// <summary>
		/// <see cref="QuantityItem"/>属性存储的成员。
		/// </summary>
		private readonly ReadOnlyCollection<ComponentQuantity> _quantityItem;
		/// <summary>
		/// <see cref="Group"/>属性存储的成员。
		/// </summary>
		private readonly PhysicalGroupParameter _group;
		/// <summary>
		/// <see cref="ChildGroup"/>属性存储的成员。
		/// </summary>
		private readonly ReadOnlyCollection<ReadOnlyCollection<PhysicalGroupParameter>> _childGroups;

		/// <summary>
		/// 使用指定的参数初始化类型<see cref="PhysicalGroup"/>的新实例。
		/// </summary>
		/// <param name="groupParamter">组别参数。</param>
		/// <param name="childGroupParamters">当前组别的子级分组参数集合。</param>
		private PhysicalGroup(PhysicalGroupParameter groupParamter
			, ReadOnlyCollection<PhysicalGroupParameter>[] childGroupParamters)
		{
			_group = groupParamter;
			// The read-only view wraps the live list, so items that the grouping methods add or
			// clear later show through QuantityItem.
			_quantityItem = new ReadOnlyCollection<ComponentQuantity>(lisQuantityItem);
			// A node with no remaining levels keeps _childGroups null, which marks it as a leaf
			// for GetChildGroupParameter and GroupComponentQuantity.
			if (childGroupParamters != null && childGroupParamters.Length > 0)
				_childGroups = new ReadOnlyCollection<ReadOnlyCollection<PhysicalGroupParameter>>(childGroupParamters);
		}

		/// <summary>
		/// 用于标识当前组别的工程量是否已被分组。
		/// </summary>
		private bool isGrouped = false;

		/// <summary>
		/// 获取当前组别下级的剩余分组模式数据。返回<c>null</c>表示当前为末级分组，
		/// 没有剩余分组模式数据。
		/// </summary>
		/// <returns>返回<c>null</c>表示没有剩余的分组模式。</returns>
		private ReadOnlyCollection<PhysicalGroupParameter>[] GetChildGroupParameter()
		{
			// Drops the level this node is using. With levels [A],[B],[C], children get [B],[C];
			// with one level left, children get null and become leaves.
			if (_childGroups == null || _childGroups.Count <= 1) return null;
			ReadOnlyCollection<PhysicalGroupParameter>[] currGroupModel =
				new ReadOnlyCollection<PhysicalGroupParameter>[_childGroups.Count - 1];
			for (int i = 1; i < _childGroups.Count; i++) currGroupModel[i - 1] = _childGroups[i];
			return currGroupModel;
		}

		/// <summary>
		/// 按楼层将构件工程量分割。
		/// </summary>
		/// <param name="groupParameter">组别参数。</param>
		private void GroupByFloor(PhysicalGroupParameter groupParameter)
		{
			//①分割工程量
			Dictionary<sbyte, List<ComponentQuantity>> dicSplit = new Dictionary<sbyte, List<ComponentQuantity>>();
			// Buckets items by floor number; each item lands in exactly one bucket.
			foreach (var item in lisQuantityItem)
			{
				List<ComponentQuantity> lisSplit = null;
				if (!dicSplit.TryGetValue(item.FloorNum, out lisSplit))
				{
					lisSplit = new List<ComponentQuantity>();
					dicSplit.Add(item.FloorNum, lisSplit);
				}
				lisSplit.Add(item);
			}
			//②生成子分组
			foreach (var item in dicSplit)
			{
				// Each floor bucket becomes a child named by the floor number, e.g. "-1" or "3",
				// and the child inherits the remaining levels.
				PhysicalGroup childItem = new PhysicalGroup(groupParameter, GetChildGroupParameter());
				childItem.Name = item.Key.ToString();
				this.AddChildData(childItem, false);
				foreach (var currQuantity in item.Value)
				{
					childItem.lisQuantityItem.Add(currQuantity);
				}
			}
			// All items now live in children, so this node's list is emptied, which ends the
			// parameter loop in GroupComponentQuantity.
			lisQuantityItem.Clear();
			lisQuantityItem.TrimExcess();
		}

		/// <summary>
		/// 按分区Id将构件工程量分割。
		/// </summary>
		/// <param name="groupParameter">组别参数。</param>
		private void GroupByRegion(PhysicalGroupParameter groupParameter)
		{
			//①分割工程量
			Dictionary<long, List<ComponentQuantity>> dicSplit = new Dictionary<long, List<ComponentQuantity>>();
			// Same split as GroupByFloor, keyed by region id; items with the default region 0 form
			// a child named "0".
			foreach (var item in lisQuantityItem)
			{
				List<ComponentQuantity> lisSplit = null;
				if (!dicSplit.TryGetValue(item.RegionId, out lisSplit))
				{
					lisSplit = new List<ComponentQuantity>();
					dicSplit.Add(item.RegionId, lisSplit);
				}
				lisSplit.Add(item);
			}
			//②生成子分组
			foreach (var item in dicSplit)
			{
				PhysicalGroup childItem = new PhysicalGroup(groupParameter, GetChildGroupParameter());
				childItem.Name = item.Key.ToString();
				this.AddChildData(childItem, false);
				foreach (var currQuantity in item.Value)
				{
					childItem.lisQuantityItem.Add(currQuantity);
				}
			}
			lisQuantityItem.Clear();
			lisQuantityItem.TrimExcess();
		}

		/// <summary>
		/// 按系统类型将构件工程量分割。
		/// </summary>
		/// <param name="groupParameter">组别参数</param>
		private void GroupBySystem(PhysicalGroupParameter groupParameter)
		{
			//①分割工程量
			Dictionary<int, List<ComponentQuantity>> dicSplit = new Dictionary<int, List<ComponentQuantity>>();
			// Same split again, keyed by system id.
			foreach (var item in lisQuantityItem)
			{
				List<ComponentQuantity> lisSplit = null;
				if (!dicSplit.TryGetValue(item.SystemId, out lisSplit))
				{
					lisSplit = new List<ComponentQuantity>();
					dicSplit.Add(item.SystemId, lisSplit);
				}
				lisSplit.Add(item);
			}
			//②生成子分组
			foreach (var item in dicSplit)
			{
				PhysicalGroup childItem = new PhysicalGroup(groupParameter, GetChildGroupParameter());
				childItem.Name = item.Key.ToString();
				this.AddChildData(childItem, false);
				foreach (var currQuantity in item.Value)
				{
					childItem.lisQuantityItem.Add(currQuantity);
				}
			}
			lisQuantityItem.Clear();
			lisQuantityItem.TrimExcess();
		}

		/// <summary>
		/// 按构件属性值将构件工程量分割。
		/// </summary>
		/// <param name="groupParameter">组别参数</param>
		/// <param name="dicProperties">构件属性字典表。</param>
		private void GroupByProperty(PhysicalGroupParameter groupParameter
			, Dictionary<int, Dictionary<string, string>> dicProperties)
		{
			//①分割工程量
			string propValue = null;
			List<ComponentQuantity> lisEmpty = new List<ComponentQuantity>(); //属性值为空的工程量数据(例如未编辑管线材料)。
			Dictionary<string, List<ComponentQuantity>> dicSplit = new Dictionary<string, List<ComponentQuantity>>();
			foreach (var item in lisQuantityItem)
			{
				// The dictionary indexer throws if an item's PropertyId is missing, so every
				// item's property id must be present in dicProperties.
				Dictionary<string, string> currProperty = dicProperties[item.PropertyId];
				// Items whose property set lacks the grouped name go to lisEmpty; all other items
				// are bucketed by the property text.
				if (currProperty.TryGetValue(groupParameter.PropertyName, out propValue))
				{
					List<ComponentQuantity> lisSplit = null;
					if (!dicSplit.TryGetValue(propValue, out lisSplit))
					{
						lisSplit = new List<ComponentQuantity>();
						dicSplit.Add(propValue, lisSplit);
					}
					lisSplit.Add(item);
				}
				else lisEmpty.Add(item); //属性值为空的工程量。
			}
			//②生成子分组
			if (_childGroups != null)
			{
				foreach (var item in dicSplit)
				{
					PhysicalGroup childItem = new PhysicalGroup(groupParameter, GetChildGroupParameter());
					childItem.Name = item.Key;
					// Children are named by the property text itself.
					this.AddChildData(childItem, true);
					foreach (var currQuantity in item.Value)
					{
						childItem.lisQuantityItem.Add(currQuantity);
					}
				}
			}
			//③顺序必须是属性值为empty的工程量排在前面，否则在未选择“以空格替代空属性”时选择构件会会出现漏选的情况。
			lisQuantityItem.Clear();
			// Only items without the property remain here, so the next parameter in the same
			// level, or the catch-all child, receives them.
			lisQuantityItem.AddRange(lisEmpty);
			lisQuantityItem.TrimExcess();
		}

		/// <summary>
		/// 为工程量构件数据进行分组。
		/// </summary>
		/// <param name="dicProperties">构件属性字典表。</param>
		private void GroupComponentQuantity(Dictionary<int, Dictionary<string, string>> dicProperties)
		{
			// Grouping moves items and adds children, so a second run on the same node is refused.
			if (isGrouped) throw new Exception("当前组别的数据已经执行过分组操作，无法再次分组！");
			//①当前为末级分组
			if (_childGroups == null) return;
			// Only the first level is applied here; deeper levels reach children through
			// GetChildGroupParameter.
			ReadOnlyCollection<PhysicalGroupParameter> currGroup = _childGroups[0];
			foreach (var item in currGroup)
			{
				//②依次对每个分组数据进行分组
				switch (item.GroupType)
				{
					case QuantityGroupType.None: //无分组模式。
						// A None parameter returns at once. Items not yet split stay on this node,
						// isGrouped stays false, and no child is grouped further.
						return;
					case QuantityGroupType.Floor: //按楼层分组
						this.GroupByFloor(item);
						break;
					case QuantityGroupType.RegionId: //按区域分组
						this.GroupByRegion(item);
						break;
					case QuantityGroupType.System: //按系统分组
						this.GroupBySystem(item);
						break;
					// Unlike the other splits, a property split may leave items behind, so the
					// loop continues to the next parameter in this level with only those items.
					case QuantityGroupType.Property: //属性分组
						this.GroupByProperty(item, dicProperties);
						break;
					default:
						throw new Exception("无法支持类型“" + item.GroupType.ToString() + "”进行排序！");
				}
				// Stops once a split has taken every item. For example, [Property 材质, Floor]
				// splits by material first, then splits by floor only the items that lack 材质.
				if (lisQuantityItem.Count == 0) break; //数据完成分组后
			}
			//③创建未归组的构件子分组
			if (lisQuantityItem.Count > 0)
			{
				// Leftovers exist only when the last parameter run was a property split, so the
				// name built below has at least one entry.
				PhysicalGroup childItem = new PhysicalGroup(new PhysicalGroupParameter(QuantityGroupType.None), GetChildGroupParameter());
				string name = null;
				foreach (PhysicalGroupParameter currPropGroup in currGroup)
				{
					if (currPropGroup.GroupType != QuantityGroupType.Property) continue;
					name += "、" + currPropGroup.PropertyName + "：空";
				}
				// Substring drops the leading "、": for property parameters 材质 and 规格 the name
				// becomes "材质：空、规格：空".
				childItem.Name = name.Substring(1);
				this.AddChildData(childItem, false);
				//同上，构件属性为空的排在前面。
				foreach (var currQuantity in lisQuantityItem)
				{
					childItem.lisQuantityItem.Add(currQuantity);
				}
				lisQuantityItem.Clear();
				lisQuantityItem.TrimExcess();
			}
			//④遍历子节点继续执行分组
			isGrouped = true;
			// isGrouped is set before descending. Each child, including the catch-all one, then
			// applies the next level to its own items.
			foreach (PhysicalGroup item in this.ChildDatas)
			{
				item.GroupComponentQuantity(dicProperties);
			}
		}

		/// <summary>
		/// 获取当前对象包含的组和工程量数据描述。
		/// </summary>
		/// <returns><see cref="System.String"/>类型，当前对象的描述字符串。</returns>
		public override string ToString()
		{
			// A node whose items were all moved down reports 0, e.g. "[[Floor,],0]".
			return "[" + Group.ToString() + "," + _quantityItem.Count.ToString() + "]";
		}
	}
}
