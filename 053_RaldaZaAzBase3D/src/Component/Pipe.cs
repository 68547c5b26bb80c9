/*
 * Models a pipe whose name, such as the default PVC DN15, carries its material and one diameter
 * with a prefix, and keeps that text and the numeric fields in step. Setting Name parses the text
 * into a material and one diameter, while setting a diameter, the material or the conduit type
 * rewrites only the matching piece of the name. A DE prefix means the name shows the outside
 * diameter, other prefixes show the nominal one, and gas or liquid conduits show Φ. SprayPipe
 * reuses all of this with the sprinkler system type and references to the sprinklers at each end.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Text.RegularExpressions;
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.AttributeEx;
using RaldaZa.NetExtension.TypeConvert;
namespace RaldaZa.AzBase3D.Component
{
	/// <summary>
	/// 管道构件类
	/// </summary>
	public class Pipe : LineComponent
	{
		private string _material = "PVC";//管材
		private double _normalDiameter = 15;//公称直径，单位为：mm
		private double _outsideDiameter = 22;//公称外径 单位为：mm
		private string _connectType = "";//管道连接方式
		private double _insulationThickness = 0;//保温厚度，单位为：mm
		private bool _isPaint = false;//是否刷漆
		private bool _isHanger = false;//是否吊架
		private bool _isInsulate = false;//是否保温
		private ConduitType _conduitType = ConduitType.通用;//指示管道的类型
		/// <summary>
		/// 管道构件类构造函数
		/// </summary>
		public Pipe()
			: base(AzComponentType.管道)
		{
			base.Name = "PVC DN15";
			base.SystemType = AzSystemType.给水;
		}
		/// <summary>
		/// 构件的名称
		/// </summary>
		[Category("通用设置")]
		[DisplayName("构件名称")]
		[Description("与构件关联的名称标识文本")]
		public override string Name
		{
			get
			{
				return base.Name;
			}
			set
			{
				// Group A becomes the material. When group B is DE in any case, the number in
				// group C sets the outside diameter, otherwise it sets the nominal one, so De22
				// sets outside 22 and DN20 sets nominal 20. The other diameter keeps its old
				// value.
				value = value.Trim();
				//格式：PE63*5.7或De70*5.7 或Φ25 或 DN20 或 DN50铸铁管
				Match mt = AzRegex.RgxPipeName.Match(value);
				if (mt.Success == false)
				{
					throw new Exception("管道的构件名称输入不合法，名称格式如：DN16、De22、Φ18.1！");
				}
				double caliber = Math.Round(double.Parse(mt.Groups["C"].Value), 3);//管径
				if (caliber <= 0)
				{
					throw new Exception("管道管径值必须为大于0的数值！");
				}
				_material = mt.Groups["A"].Value;
				if (mt.Groups["B"].Value.ToUpper() == "DE")
				{
					_outsideDiameter = caliber;
				}
				else
				{
					_normalDiameter = caliber;
				}
				base.Name = value;
			}
		}
		/// <summary>
		/// 指示构件所属的系统类型。
		/// </summary>
		[Category("通用设置")]
		[DisplayName("系统类型")]
		[Description("指示构件所属的系统类型")]
		public override AzSystemType SystemType
		{
			get
			{
				return base.SystemType;
			}
			set
			{
				// Only electrical system types are refused, and they are refused without an error.
				if (ComponentMethod.GetSpecialityCategoryBySystem(value) != AzSpecialityCategory.电气工程)
				{
					base.SystemType = value;
				}
			}
		}
		/// <summary>
		///  管道的公称直径值,如:DN20的公称直径值为20
		/// </summary>
		[Category("尺寸")]
		[DisplayName("公称直径(mm)")]
		[Description("管道截面公称直径,单位:mm")]
		public double NormalDiameter
		{
			get { return _normalDiameter; }
			set
			{
				// The value is rounded to three decimals and compared with the stored one first,
				// so setting an equal value never touches the name.
				value = Math.Round(value, 3);
				if (value == _normalDiameter)
					return;
				if (value < 0)
				{
					throw new Exception("管道公称直径值不能小于0！");
				}
				else if (value == 0)//公称直径为0
				{
					// Zero is allowed only while the outside diameter is nonzero, and the name's
					// diameter is then replaced by De plus the outside value; for example, DN15
					// with outside 22 becomes De22.
					if (_outsideDiameter == 0)
					{
						throw new Exception("管道公称直径值和管外径值不能同时为0！");
					}
					_normalDiameter = value;
					base.Name = AzRegex.RgxDiameter.Replace(base.Name, "De" + _outsideDiameter.ToString(), 1);
				}
				else
				{
					// The name is parsed again to find its prefix. When that prefix is not DE, the
					// first diameter match is replaced with the same prefix and the new number, so
					// DN with 20 gives DN20; when it is DE, the name keeps showing the outside
					// diameter.
					_normalDiameter = value;
					//注意：判断规格如果不是DE时，才修改管径
					Match mt = AzRegex.RgxPipeName.Match(base.Name);
					if (mt.Groups["B"].Value.ToUpper() != "DE")
					{
						base.Name = AzRegex.RgxDiameter.Replace(base.Name, mt.Groups["B"].Value + value.ToString(), 1);
					}
				}
			}
		}
		/// <summary>
		///  管道的公称外径值,如:De12的公称外径值为12
		/// </summary>
		[Category("尺寸")]
		[DisplayName("公称外径(mm)")]
		[Description("管道截面公称外径,单位:mm")]
		public double OutsideDiameter
		{
			get { return _outsideDiameter; }
			set
			{
				// Mirrors NormalDiameter with the same rounding and early return. Zero is allowed
				// only while the nominal diameter is nonzero and then shows DN plus the nominal
				// value. A positive value rewrites the name only when its prefix is DE.
				value = Math.Round(value, 3);
				if (value == _outsideDiameter)
					return;

				if (value < 0)
				{
					throw new Exception("管道外径值不能小于0！");
				}
				else if (value == 0)
				{
					if (_normalDiameter == 0)
					{
						throw new Exception("管道公称直径值和管外径值不能同时为0！");
					}
					_outsideDiameter = value;
					base.Name = AzRegex.RgxDiameter.Replace(base.Name, "DN" + _normalDiameter, 1);
				}
				else
				{
					_outsideDiameter = value;
					//注意：判断规格如果是DE时，才修改管径
					Match mt = AzRegex.RgxPipeName.Match(base.Name);
					if (mt.Groups["B"].Value.ToUpper() == "DE")
					{
						base.Name = AzRegex.RgxDiameter.Replace(base.Name, "De" + value.ToString(), 1);
					}
				}
			}
		}
		/// <summary>
		///  管道的保温层厚度值(mm)
		/// </summary>
		/// <remarks>该属性在“是否保温”属性为“是”的情况才生效</remarks>
		[Category("尺寸")]
		[DisplayName("保温厚度(mm)")]
		[Description("管道保温层厚度值,该属性值在“是否保温”属性为“是”的情况才生效,单位为:mm")]
		public double InsulationThickness
		{
			get { return _insulationThickness; }
			set
			{
				if (value < 0)
				{
					throw new Exception("管道保温厚度值不能小于0！");
				}
				// Rounding happens after the sign check, so -0.0001 is rejected even though it
				// would round to zero.
				_insulationThickness = Math.Round(value, 3);
			}
		}
		/// <summary>
		/// 管道连接方式
		/// </summary>
		[Category("其它")]
		[DisplayName("连接方式")]
		[Description("管道连接方式同管道所属系统，一般不需要用户设置")]
		public string ConnectType
		{
			get { return _connectType; }
			set { _connectType = value.Trim(); }
		}
		/// <summary>
		/// 指示在工程量计算是是否要考虑刷漆。
		/// </summary>
		[Category("换算")]
		[DisplayName("是否刷漆")]
		[Description("该属性指示在工程量计算是是否要考虑刷漆")]
		[TypeConverter(typeof(YesNoConvert))]
		[DefaultValue(false)]
		public bool IsPaint
		{
			get { return _isPaint; }
			set
			{
				_isPaint = value;
			}
		}
		/// <summary>
		/// 是否要考虑吊架
		/// </summary>
		[Category("换算")]
		[DisplayName("是否吊架")]
		[Description("该属性指示在工程量计算是是否要考虑吊架")]
		[TypeConverter(typeof(YesNoConvert))]
		[DefaultValue(false)]
		public bool IsHanger
		{
			get { return _isHanger; }
			set { _isHanger = value; }
		}
		/// <summary>
		/// 是否保温
		/// </summary>
		[Category("换算")]
		[DisplayName("是否保温")]
		[Description("该属性指示管道是否要计算保温工程量")]
		[TypeConverter(typeof(YesNoConvert))]
		[DefaultValue(false)]
		public bool IsInsulate
		{
			get { return _isInsulate; }
			set { _isInsulate = value; }
		}
		/// <summary>
		/// 指示管道是否带有保护层
		/// </summary>
		[Category("换算")]
		[DisplayName("带保护层")]
		[Description("指示管道是否带有保护层。")]
		[TypeConverter(typeof(YesNoConvert))]
		[DefaultValue(false)]
		public bool WithProtectiveLayer { get; set; }
		/// <summary>
		/// 管道类型
		/// </summary>
		[Category("其它")]
		[DisplayName("管道类型")]
		[Description("该属性指示管道类型")]
		[DefaultValue(ConduitType.通用)]
		public ConduitType ConduitType
		{
			get { return _conduitType; }
			set
			{
				_conduitType = value;
				// Gas and liquid conduits replace the first dn or de prefix, in any case, with Φ,
				// so 铜管 DN15 becomes 铜管 Φ15.
				if (_conduitType == ConduitType.气管 || _conduitType == ConduitType.液管)
				{
					Regex rgx1 = new Regex(@"[dD][eEnN]");
					base.Name = rgx1.Replace(base.Name, "Φ", 1);
				}
				else
				{
					Regex rgx2 = new Regex(@"Φ");
					// Other types turn the first Φ back into DN when the nominal diameter is
					// positive or the outside diameter is zero, otherwise into DE, so a pipe with
					// only an outside diameter shows DE.
					if (_normalDiameter > 0 || _outsideDiameter == 0)
						base.Name = rgx2.Replace(base.Name, "DN", 1);
					else
						base.Name = rgx2.Replace(base.Name, "DE", 1);
				}
			}
		}
		/// <summary>
		/// 管材
		/// </summary>
		[Category("其它")]
		[DisplayName("材质")]
		[Description("构件的材质信息,一般不需要此属性")]
		public string Material
		{
			get { return _material; }
			set
			{
				value = value.Trim();
				if (string.IsNullOrEmpty(value))
				{
					throw new Exception("管道材质不能为空！");
				}
                if (value == _material)
                    return;

                // The old material is found in the name and replaced in place, so PVC DN15 with 铜管
                // becomes 铜管 DN15.
                int tmpPoint = base.Name.IndexOf(_material);
				base.Name = base.Name.Substring(0, tmpPoint) + value + base.Name.Substring(tmpPoint + _material.Length);
				_material = value;
			}
		}
		/// <summary>
		/// 实现对象的比较方法
		/// </summary>
		/// <param name="other"></param>
		/// <returns></returns>
		public override int CompareTo(AzComponent other)
		{
			// Components of the same type are cast to Pipe and ordered by material, nominal
			// diameter, outside diameter, connection type and finally name, returning at the first
			// difference; other types use the base ordering.
			if (ComponentType == other.ComponentType)
			{
				Pipe other2 = (Pipe)other;
				int ret = _material.CompareTo(other2._material);
				if (ret == 0)
					ret = _normalDiameter.CompareTo(other2._normalDiameter);
				else
					return ret;
				if (ret == 0)
					ret = _outsideDiameter.CompareTo(other2._outsideDiameter);
				else
					return ret;
				if (ret == 0)
					ret = _connectType.CompareTo(other2._connectType);
				else
					return ret;
				if (ret == 0)
					ret = Name.CompareTo(other.Name);
				return ret;
			}
			else
			{
				return base.CompareTo(other);
			}
		}
		/// <summary>
		/// 获取构件的特有属性字典
		/// </summary>
		/// <returns>返回特有属性字典</returns>
		public override Dictionary<string, string> GetComponentProperty()
		{
			Dictionary<string, string> dic = base.GetComponentProperty();
			dic.Add("材质", Material);
			dic.Add("保温厚度(mm)", InsulationThickness.ToString());
			dic.Add("公称直径(mm)", NormalDiameter.ToString());
			dic.Add("公称外径(mm)", OutsideDiameter.ToString());
			dic.Add("连接方式", ConnectType);
			dic.Add("管道类型", ConduitType.ToString());
			dic.Add("是否刷漆", IsPaint.ToString());
			dic.Add("是否吊架", IsHanger.ToString());
			dic.Add("是否保温", IsInsulate.ToString());
			dic.Add("带保护层", WithProtectiveLayer.ToString());
			return dic;
		}
		/// <summary>
		/// 获取构件的显示名称
		/// </summary>
		/// <returns>构件的显示名称</returns>
		public override string GetDisplayName()
		{
			// Connection type, a gas or liquid conduit type, and 超高 are each appended after a
			// comma, and the first comma is dropped. With all three present the result is
			// Name(connection,气管,超高); with none, the result is just Name.
			string str = "";
			if (!string.IsNullOrEmpty(ConnectType)) str += "," + ConnectType;
			if (ConduitType == ConduitType.气管 || ConduitType == ConduitType.液管)
				str += "," + ConduitType.ToString();
			if (SuperElevation) str += ",超高";
			if (str.Length == 0) return Name;
			return Name + "(" + str.Substring(1) + ")";
		}
		/// <summary>
		/// 使用指定的字典属性初始化构件属性
		/// </summary>
		/// <param name="dicProperty">属性名-属性值字典对象</param>
		public override void InitComponentProperty(Dictionary<string, string> dicProperty)
		{
			// Values are written straight into the fields, so the name is not rewritten and the
			// setters' range checks do not run.
			base.InitComponentProperty(dicProperty);
			if (dicProperty.TryGetValue("系统类型", out string strCurVal))
			{
				SystemType = (AzSystemType)Enum.Parse(typeof(AzSystemType), strCurVal);
			}
			if (dicProperty.TryGetValue("材质", out strCurVal))
			{
				_material = strCurVal;
			}
			if (dicProperty.TryGetValue("公称直径(mm)", out strCurVal))
			{
				// TryParse writes its out argument even when parsing fails, so unparseable text
				// sets the field to 0, false or the enum's zero value rather than keeping the old
				// one.
				double.TryParse(strCurVal, out _normalDiameter);
			}
			if (dicProperty.TryGetValue("公称外径(mm)", out strCurVal))
			{
				double.TryParse(strCurVal, out _outsideDiameter);
			}
			if (dicProperty.TryGetValue("保温厚度(mm)", out strCurVal))
			{
				double.TryParse(strCurVal, out _insulationThickness);
			}
			if (dicProperty.TryGetValue("连接方式", out strCurVal))
			{
				ConnectType = strCurVal;
			}
			if (dicProperty.TryGetValue("是否刷漆", out strCurVal))
			{
				bool.TryParse(strCurVal, out _isPaint);
			}
			if (dicProperty.TryGetValue("是否吊架", out strCurVal))
			{
				bool.TryParse(strCurVal, out _isHanger);
			}
			if (dicProperty.TryGetValue("是否保温", out strCurVal))
			{
				bool.TryParse(strCurVal, out _isInsulate);
			}
			if (dicProperty.TryGetValue("管道类型", out strCurVal))
			{
				Enum.TryParse(strCurVal, out _conduitType);
			}
			// Unlike the other flags, this one changes only when the text parses.
			if (dicProperty.TryGetValue("带保护层", out strCurVal) && bool.TryParse(strCurVal, out bool isTrue))
			{
				WithProtectiveLayer = isTrue;
			}
		}
		public override bool ModifyBySystem(AzSystemBase systemData)
		{
			if (!base.ModifyBySystem(systemData))
			{
				return false;
			}
			// Returns false unless the base accepts the data and it is plumbing system data;
			// otherwise the material and four flags are copied through the setters.
			if (!(systemData is PlumbingProjectSystem plbSys))
				return false;

			Material = plbSys.Material;
			IsPaint = plbSys.IsPaint;
			IsHanger = plbSys.IsHanger;
			IsInsulate = plbSys.IsInsulate;
			WithProtectiveLayer = plbSys.WithProtectiveLayer;
			return true;
		}
		/// <summary>
		/// 将管道管径置为0
		/// </summary>
		public void SetZeroCaliber()
		{
			// Clears both diameters at once, a state the diameter setters refuse to reach, and
			// rebuilds the name as the material followed by DN0.
			_normalDiameter = 0;
			_outsideDiameter = 0;
			_connectType = "";

			base.Name = Material + " DN0";
		}
	}

	/// <summary>
	/// 喷淋管道类
	/// </summary>
	public class SprayPipe : Pipe
	{
		/// <summary>
		/// 管道起始位置所属的喷淋头
		/// </summary>
		[Category("喷淋头")]
		[DisplayName("起始喷淋头")]
		[Description("表示管道起始位置处的喷淋头")]
		[Browsable(false)]
		public Sprinkler StartSprinkler { get; set; }
		/// <summary>
		/// 管道终止位置所属的喷淋头
		/// </summary>
		[Category("喷淋头")]
		[DisplayName("终止喷淋头")]
		[Description("表示管道终止位置处的喷淋头")]
		[Browsable(false)]
		public Sprinkler EndSprinkler { get; set; }
		/// <summary>
		/// 喷淋管道构件类，默认的系统类型为喷淋类型
		/// </summary>
		public SprayPipe()
		{
			// Runs after the Pipe constructor has set the water supply system and replaces it with
			// the sprinkler system.
			base.SystemType = AzSystemType.喷淋;
		}
	}
}
