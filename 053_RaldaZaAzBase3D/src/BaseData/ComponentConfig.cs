/*
 * Loads component and electrical settings once from the embedded system configuration XML and
 * serves them through static lookups. ComponentConfig is an immutable struct holding one component
 * type's unit, ordering code, bill feature names and the properties shown in the property window.
 * The BaseConfig static constructor reads the sections UnitConvert, ComponentData,
 * ComponentTypeMatch, PropertyNameCode, PropertyValueConvert and Electrical in that order. It
 * fills read-only dictionaries and collections, so every static member depends on that document.
 * When a key is absent, the lookups return an empty string, a default value, 1.0, 0, false or
 * null.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Xml;

namespace RaldaZa.AzBase3D.BaseData
	{
	/// <summary>构件配置类</summary>
	public struct ComponentConfig
		{
		#region==========字段============

		private readonly ushort _orderId;
		private readonly string _unit;
		private readonly AzComponentType _componentType;
		/// <summary>
		/// Built from a comma-split string in the constructor; it is null only in a
		/// default-constructed value.
		/// </summary>
		private readonly ReadOnlyCollection<string> _billFeatureNames;

		/// <summary>表明在属性窗体中显示的属性名称</summary>
		private readonly HashSet<string> hashDisplayProperty;
		#endregion

		#region==========属性============

		/// <summary>获取构件类型值</summary>
		public AzComponentType ComponentType
			{
			get
				{
				return _componentType;
				}
			}

		/// <summary>获取计量单位字符串</summary>
		public string Unit
			{
			get
				{
				return _unit;
				}
			}

		/// <summary>获取构件类型枚举对应的编码，该数值越小越靠前</summary>
		public ushort OrderId
			{
			get
				{
				return _orderId;
				}
			}

		/// <summary>获取构件特征属性集合</summary>
		public ReadOnlyCollection<string> BillFeatureNames
			{
			get
				{
				return _billFeatureNames;
				}
			}
		#endregion

		#region==========公共方法============

		/// <summary>
		/// 构件属性是否在属性窗口中显示
		/// </summary>
		/// <param name="propertyName">属性名称</param>
		/// <returns></returns>
		public bool IsDisplayProperty(string propertyName)
			{
			// Null when the config gave an empty DisplayProperty or the struct is a default value,
			// so no property is displayed.
			if(hashDisplayProperty == null)
				return false;
			return hashDisplayProperty.Contains(propertyName);
			}

		/// <summary>返回表示当前对象的字符串</summary>
		/// <returns></returns>
		public override string ToString()
			{
			// Type X with order 3 and unit m gives 'X[3,m]'.
			return _componentType.ToString() + '[' +_orderId.ToString()+','+ _unit + ']';
			}
		#endregion
		//==========内部成员==========
		internal ComponentConfig(AzComponentType componentType, string unit,ushort orderId, string strDisplayProperty, string billFeature)
			{
			_unit = unit;
			_orderId = orderId;
			_componentType = componentType;

			// Splits without trimming, so 'A, B' yields 'A' and ' B'; an empty attribute gives a
			// single empty name.
			_billFeatureNames = new ReadOnlyCollection<string>(billFeature.Split(','));

			if(string.IsNullOrEmpty(strDisplayProperty))
				hashDisplayProperty = null;
			else
				hashDisplayProperty = new HashSet<string>(strDisplayProperty.Split(','));
			}
		}
	}

namespace RaldaZa.AzBase3D.BaseData
	{
	/// <summary>全局配置类</summary>
	public static class BaseConfig
		{
		#region==========字段============

		/// <summary>电缆代码项目集合</summary>
		private static readonly ReadOnlyCollection<string> _cableCodeItem;

		/// <summary>电气敷设类型项目集合</summary>
		private static readonly ReadOnlyCollection<string> _electricLayTypeItem;

		/// <summary>电气导管列表</summary>
		private static readonly ReadOnlyCollection<string> _electricPipeCodeItem;

		private static readonly ReadOnlyCollection<string> _wireCodeItem;
		private static readonly ReadOnlyCollection<KeyValuePair<string, double>> _circuitKeywordItem;
		//开关个数匹配数据
		private static readonly KeyValuePair<string,byte>[] switchCountMatchDatas;

		/// <summary>计量单位换算数据</summary>
		private static readonly Dictionary<string, UnitConvertData> dicUnitConvertData;

		/// <summary>以构件类型为键，构件配置为值的字典集合</summary>
		private static readonly Dictionary<AzComponentType, ComponentConfig> dicComponentConfig;
		/// <summary>专业类型匹配数据</summary>
		private static readonly Dictionary<AzSpecialityCategory, ComponentTypeMatch[]> dicComponentTypeMatch;

		/// <summary>以属性简写为键，属性名称为值的字典集合</summary>
		private static readonly Dictionary<string, string> dicAbbreviationPropertyName;

		/// <summary>以属性名称为键，属性简写为值的字典集合</summary>
		private static readonly Dictionary<string, string> dicPropertyNameAbbreviation;

		/// <summary>订制处理的属性值</summary>
		private static readonly Dictionary<string, Dictionary<string, string>> dicPropertyValueConvert;
		#endregion
		#region==========属性============

		/// <summary>获取电缆代码项目集合</summary>
		public static ReadOnlyCollection<string> CableCodeItem
			{
			get
				{
				return _cableCodeItem;
				}
			}

		/// <summary>获取线路关键字数据</summary>
		public static ReadOnlyCollection<KeyValuePair<string, double>> CircuitKeywordItem
			{
			get
				{
				return _circuitKeywordItem;
				}
			}

		/// <summary>获取电气敷设类型项目集合</summary>
		public static ReadOnlyCollection<string> ElectricLayTypeItem
			{
			get
				{
				return _electricLayTypeItem;
				}
			}

		/// <summary>获取电气导管代码项目集合</summary>
		public static ReadOnlyCollection<string> ElectricPipeCodeItem
			{
			get
				{
				return _electricPipeCodeItem;
				}
			}

		/// <summary>获取电线代码项目集合</summary>
		public static ReadOnlyCollection<string> WireCodeItem
			{
			get
				{
				return _wireCodeItem;
				}
			}
		#endregion

		#region=========构造函数===========

		/// <summary>
		/// Runs once, on first use of BaseConfig. A missing section (SelectSingleNode returns
		/// null), an unparsable number or a duplicate key throws here. The error then surfaces as
		/// TypeInitializationException on this and every later access.
		/// </summary>
		static BaseConfig()
			{
			//计量单位
			dicUnitConvertData = new Dictionary<string, UnitConvertData>(11);
			//构件配置
			dicComponentConfig = new Dictionary<AzComponentType, ComponentConfig>(76);
			//专业类型匹配数据
			dicComponentTypeMatch = new Dictionary<AzSpecialityCategory, ComponentTypeMatch[]>(3);
			//属性名称代码
			dicAbbreviationPropertyName = new Dictionary<string, string>(53);
			// The numbers are initial capacities only; the dictionaries grow past them.
			dicPropertyNameAbbreviation = new Dictionary<string, string>(53);
			//订制处理的属性值
			dicPropertyValueConvert = new Dictionary<string, Dictionary<string, string>>();

			//构件配置文件
			var systemConfigXmlDoc = ConfigFile.GetSystemConfigFile();

			//计量单位换算数据
			var nodeUnitConvert = systemConfigXmlDoc.SelectSingleNode(@"/AzConfig/UnitConvert");
			// Each element names a base unit. Each child gives one Value factor shared by all
			// units listed in its Name, separated by '|': Name 'a|b' with Value '2' registers a
			// and b with factor 2.
			foreach(XmlElement unitNode in nodeUnitConvert.ChildNodes)
				{
				var data = new UnitConvertData(unitNode.GetAttribute("Name"));
				foreach (XmlElement convertNode in unitNode)
					{
					var factor = Double.Parse(convertNode.GetAttribute("Value"));
					foreach(var unit in convertNode.GetAttribute("Name").Split('|'))
						data.AddConvertUnit(unit, factor);
					}
				// Keyed by the BaseUnit of the built data, so a repeated base unit throws from
				// Add.
				dicUnitConvertData.Add(data.BaseUnit, data);
				}
			//一级节点--专业构件类型（“强电”）
			var nodeComponentData = systemConfigXmlDoc.SelectSingleNode(@"/AzConfig/ComponentData");
			// Two levels: the first-level node groups components, and each second-level tag name
			// must be an AzComponentType member. Other tags are skipped.
			foreach(XmlNode xmlNode in nodeComponentData.ChildNodes)
				{
				//二级节点--构件数据集合（“电气构件”）
				foreach(XmlElement xmlCompConfigNode in xmlNode.ChildNodes)
					{
					AzComponentType type;
					//构件类型名称
					if(!Enum.TryParse(xmlCompConfigNode.Name, out type))
						continue;
					//构件配置数据
					var config = new ComponentConfig(type, xmlCompConfigNode.GetAttribute("Unit"),
						UInt16.Parse(xmlCompConfigNode.GetAttribute("OrderId")),
						xmlCompConfigNode.GetAttribute("DisplayProperty"),
						xmlCompConfigNode.GetAttribute("BillFeature")
						);
					// A component type listed twice throws.
					dicComponentConfig.Add(type, config);
					}
				}

			//专业类型匹配数据
			var listComponentMatchData = new List<ComponentTypeMatch>();
			var componentTypeMatchNode = systemConfigXmlDoc.SelectSingleNode(@"/AzConfig/ComponentTypeMatch");
			// Category tags that are not AzSpecialityCategory members are skipped, as are
			// component tags that are not AzComponentType members.
			foreach(XmlNode xmlNode in componentTypeMatchNode.ChildNodes)
				{
				//二级节点--构件匹配数据集合（“电气构件”）
				AzSpecialityCategory type;
				if(!Enum.TryParse(xmlNode.Name, out type))
					continue;
				foreach (XmlElement xmlCompMatchNode in xmlNode.ChildNodes)
					{
					AzComponentType compType;
					if(!Enum.TryParse(xmlCompMatchNode.Name, out compType))
						continue;
					listComponentMatchData.Add(
						new ComponentTypeMatch(compType, xmlCompMatchNode.GetAttribute("Keyword"), xmlCompMatchNode.GetAttribute("InstallHeight")));
					}
				// ToArray copies the list, so clearing and reusing it for the next category keeps
				// each array intact. The array keeps config order, and GetComponentMatchData
				// relies on that order.
				dicComponentTypeMatch.Add(type, listComponentMatchData.ToArray());
				//清空数据
				listComponentMatchData.Clear();
				}

			//属性名称代码
			var nodePropertyNameCode = systemConfigXmlDoc.SelectSingleNode(@"/AzConfig/PropertyNameCode");
			foreach(XmlElement xmlNode in nodePropertyNameCode.ChildNodes)
				{
				// Fills the maps in both directions from one element, so a repeated Value or a
				// repeated Name throws.
				dicAbbreviationPropertyName.Add(xmlNode.GetAttribute("Value"), xmlNode.GetAttribute("Name"));
				dicPropertyNameAbbreviation.Add(xmlNode.GetAttribute("Name"), xmlNode.GetAttribute("Value"));
				}
			//订制处理的属性值
			var nodeConvert = systemConfigXmlDoc.SelectSingleNode("/AzConfig/PropertyValueConvert");
			foreach (XmlElement attributeNode in nodeConvert.ChildNodes)
				{
				var mapper = new Dictionary<string, string>(attributeNode.ChildNodes.Count);
				foreach(XmlElement formatNode in attributeNode.ChildNodes)
					mapper.Add(formatNode.GetAttribute("Value"), formatNode.GetAttribute("Format"));
				// Keyed by the element's tag name; each child maps a stored Value to its Format
				// string.
				dicPropertyValueConvert.Add(attributeNode.Name, mapper);
				}
			//电气
			var nodeElectricData = systemConfigXmlDoc.SelectSingleNode("/AzConfig/Electrical");

			//线路关键字数据
			var nodeCircuitKeyword = nodeElectricData.SelectSingleNode("CircuitKeyword");
			// Keyword text with a numeric Weight, kept in config order.
			var circuitContent = new List<KeyValuePair<string, double>>(nodeCircuitKeyword.ChildNodes.Count);
			foreach (XmlElement keywordNode in nodeCircuitKeyword.ChildNodes)
				{
				circuitContent.Add(new KeyValuePair<string, double>(keywordNode.GetAttribute("Text"),
				Double.Parse(keywordNode.GetAttribute("Weight"))) );
				}
			_circuitKeywordItem = new ReadOnlyCollection<KeyValuePair<string, double>>(circuitContent.ToArray());

			//导线代码项目集合
			var listCableCode=new List<string>();
			// listCableCode is reused for four lists, and each is copied by ToArray before the
			// next Clear.
			var nodeConductor = nodeElectricData.SelectSingleNode("Material/Wiring");
			foreach (XmlElement conductorNode in nodeConductor.ChildNodes)
				listCableCode.Add(conductorNode.GetAttribute("Code"));
			_wireCodeItem = new ReadOnlyCollection<string>(listCableCode.ToArray());

			//电缆代码项目集合
			listCableCode.Clear();
			var nodeCable = nodeElectricData.SelectSingleNode("Material/Cable");
			foreach (XmlElement cableNode in nodeCable.ChildNodes)
				listCableCode.Add(cableNode.GetAttribute("Code"));
			_cableCodeItem = new ReadOnlyCollection<string>(listCableCode.ToArray());

			//电气导管代码项目集合
			listCableCode.Clear();
			var nodePipe = nodeElectricData.SelectSingleNode("Material/Conduit");
			foreach (XmlElement pipeNode in nodePipe.ChildNodes)
				listCableCode.Add(pipeNode.GetAttribute("Code"));
			_electricPipeCodeItem = new ReadOnlyCollection<string>(listCableCode.ToArray());

			//电气敷设类型项目集合
			listCableCode.Clear();
			var nodeLayType = nodeElectricData.SelectSingleNode("LayType");
			foreach (XmlElement layNode in nodeLayType.ChildNodes)
				listCableCode.Add(layNode.GetAttribute("Name"));
			_electricLayTypeItem = new ReadOnlyCollection<string>(listCableCode.ToArray());

			//导线个数
			var nodeWiringCountMatch = nodeElectricData.SelectSingleNode("WiringCountMatch");
			var countItem = new List<KeyValuePair<string, byte>>(nodeWiringCountMatch.ChildNodes.Count);
			// Convert.ToByte throws for values outside 0 to 255.
			foreach (XmlElement node in nodeWiringCountMatch.ChildNodes)
				countItem.Add(new KeyValuePair<string, byte>(node.GetAttribute("Keyword"), Convert.ToByte(node.GetAttribute("Value"))));
			switchCountMatchDatas=countItem.ToArray();
			}
		#endregion

		#region==========公共方法============

		/// <summary>
		/// 判断材料是否为电缆
		/// </summary>
		/// <param name="material">材料名称</param>
		/// <returns>是否为电缆</returns>
		public static bool IsCable(string material)
			{
			// The input is trimmed and uppercased, the codes are used as stored, and any code
			// found as a substring makes it a cable: 'abc 3x4' becomes 'ABC 3X4' and matches a
			// code 'ABC'.
			material = material.Trim().ToUpper();
			foreach(string determineString in _cableCodeItem)
				{
				if(material.Contains(determineString))
					return true;
				}
			return false;
			}
		/// <summary>
		/// 根据属性名称获取属性简写
		/// </summary>
		/// <param name="propertyName">属性名称.</param>
		/// <returns></returns>
		public static string GetAbbreviationByPropertyName(string propertyName)
			{
			string abbreviation = "";
			// An unknown name gives an empty string.
			if(dicPropertyNameAbbreviation.TryGetValue(propertyName, out abbreviation))
				return abbreviation;
			return "";
			}

		/// <summary>获取构件配置项</summary>
		public static ComponentConfig GetComponentConfig(AzComponentType componentType)
			{
			ComponentConfig config;
			if(dicComponentConfig.TryGetValue(componentType, out config))
				return config;
			// An unknown type gets a default struct: Unit and BillFeatureNames are null, OrderId
			// is 0, and IsDisplayProperty is false for every name.
			return new ComponentConfig();
			}
		/// <summary>
		/// 根据属性简写获取属性名称
		/// </summary>
		/// <param name="abbreviation">属性简写</param>
		/// <returns></returns>
		public static string GetPropertyNameByAbbreviation(string abbreviation)
			{
			var propertyName = "";
			if(dicAbbreviationPropertyName.TryGetValue(abbreviation, out propertyName))
				return propertyName;
			return "";
			}
		/// <summary>
		/// 获取开关个数，组数
		/// </summary>
		/// <param name="switchName">开关名称</param>
		public static byte MatchSwitchCount(string switchName)
			{
			//三控、双控开关需要特殊处理
			if(switchName.Contains("双控") || switchName.Contains("三控"))
				return 0;
			// Otherwise the first keyword, in config order, found in the name gives the count. No
			// match gives 0, the same value returned for two- and three-way switches.
			foreach(var item in switchCountMatchDatas)
				{
				if(switchName.Contains(item.Key))
					return item.Value;
				}
			return 0;
			}
		/// <summary>
		/// 获取订制的属性值
		/// </summary>
		public static bool GetPropertyValueConvert(string propertyName, string propertyValue, ref string convertValue)
			{
			Dictionary<string, string> mapper;
			// If propertyName is unknown, convertValue is left as passed in.
			if(dicPropertyValueConvert.TryGetValue(propertyName, out mapper))
				{
				// If propertyName is known but the value is not, TryGetValue sets convertValue to
				// null even though false is returned.
				if(mapper.TryGetValue(propertyValue, out convertValue))
					return true;
				}
			return false;
			}
		/// <summary>
		/// 获取计量单位转换数据
		/// </summary>
		/// <param name="baseUnit">基线计量单位</param>
		public static UnitConvertData GetUnitConvertData(string baseUnit)
			{
			UnitConvertData data;
			if(dicUnitConvertData.TryGetValue(baseUnit, out data))
				return data;
			// An unknown base unit gives the type's default value.
			return default(UnitConvertData);
			}

		/// <summary>
		/// 获取数量转换系数
		/// </summary>
		/// <param name="baseUnit">基线计量单位</param>
		/// <param name="convertUnit">转换后的计量单位</param>
		public static double GetUnitConvertFactor(string baseUnit, string convertUnit)
			{
			UnitConvertData data;
			if(dicUnitConvertData.TryGetValue(baseUnit, out data))
				return data.GetConverFactor(convertUnit);
			// An unknown base unit gives factor 1.0, so a quantity stays unchanged.
			return 1.0;
			}

		/// <summary>
		/// 获取专业类型匹配数据
		/// </summary>
		public static ComponentTypeMatch GetComponentMatchData(AzSpecialityCategory specialityCategory, string componentName)
			{
			ComponentTypeMatch[] arrayData;
			if(dicComponentTypeMatch.TryGetValue(specialityCategory, out arrayData))
				{
				// The first rule in config order whose keyword matches wins; no category entry or
				// no match gives null.
				foreach(ComponentTypeMatch data in arrayData)
					{
					if(data.IsMatch(componentName))
						{
						return data;
						}
					}
				}
			return null;
			}
		#endregion
		}
	}
