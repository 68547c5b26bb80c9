/*
 * Models a refrigerant line as one line component that owns two inner Pipe objects, a gas pipe and
 * a liquid pipe, and keeps them in step with itself. Shared settings (material, flags, speciality,
 * system type, super elevation and end points) are written to both inner pipes, while each
 * diameter and insulation thickness goes to one pipe only. The name has the form material, Φ gas
 * diameter, slash, liquid diameter. The material and diameter setters rewrite just their part of
 * that text, and the Name setter parses the whole text and routes the parts back through those
 * setters. Property dictionaries and HVAC system data are applied through the same setters, so
 * they get the same checks.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Text.RegularExpressions;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.AttributeEx;
using RaldaZa.NetExtension.TypeConvert;
using RaldaZa.AzBase3D.AzTypeConvert;
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.Component.Renderer.Geometry;
namespace RaldaZa.AzBase3D.Component
{
	/// <summary>
	/// 冷媒管构件类。
	/// </summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class AirConditionPipe : LineComponent
	{
		private readonly Pipe _gasPipe = new Pipe();//气管
		private readonly Pipe _fluidPipe = new Pipe();//液管
		public AirConditionPipe()
			: base(AzComponentType.冷媒管)
		{
			// Material is set on the gas pipe and copied to the liquid pipe, because the Material
			// getter below reads only the gas pipe.
			_gasPipe.Material = "铜管";
			_gasPipe.ConduitType = ConduitType.气管;
			_fluidPipe.Material = _gasPipe.Material;
			_fluidPipe.ConduitType = ConduitType.液管;
			// Each pipe's outside diameter is set equal to its nominal one, the same pairing the
			// diameter setters below keep.
			_gasPipe.NormalDiameter = 25.4;
			_gasPipe.OutsideDiameter = _gasPipe.NormalDiameter;
			_fluidPipe.NormalDiameter = 12.7;
			_fluidPipe.OutsideDiameter = _fluidPipe.NormalDiameter;
			// Both inner pipes take the base start and end points, so all three lie on one line.
			_gasPipe.StartPoint = StartPoint;
			_fluidPipe.StartPoint = StartPoint;
			_gasPipe.EndPoint = EndPoint;
			_fluidPipe.EndPoint = EndPoint;
			GasInsulateThickness = 20;
			FluidInsulateThickness = 15;
			IsHanger = false;
			IsInsulate = false;
			// Built from the values above, giving 铜管 Φ25.4/12.7; the material and diameter setters
			// search this text for their piece, so it must keep this layout.
			base.Name = _gasPipe.Material + " Φ" + _gasPipe.NormalDiameter + "/" + _fluidPipe.NormalDiameter;
		}
		/// <summary>
		/// 与构件关联的名称文本。
		/// </summary>
		[Category("通用设置")]
		[DisplayName("构件名称")]
		[Description("指示冷媒管名称标识文本。")]
		public override string Name
		{
			get
			{
				return base.Name;
			}
			set
			{
				// The input is trimmed and must match the pipe-pair pattern, and both diameters
				// are rounded to three decimals and must be positive, before any value is changed.
				value = value.Trim();

				//格式：铜管 Φ15.9/9.5
				Match mt = AzRegex.RgxAirConditionPipe.Match(value);
				if (mt.Success == false)
				{
					throw new Exception("冷媒管构件名称输入不合法，格式如：铜管 Φ15.9/9.5！");
				}

				// Group B holds the gas diameter and group C the liquid one, so 铜管 Φ15.9/9.5 gives
				// 15.9 and 9.5.
				double sCaliber = Math.Round(double.Parse(mt.Groups["B"].Value), 3);//气管管径
				if (sCaliber <= 0)
				{
					throw new Exception("气管管径值必须为大于0的数值！");
				}

				double yCaliber = Math.Round(double.Parse(mt.Groups["C"].Value), 3);//液管管径
				if (yCaliber <= 0)
				{
					throw new Exception("液管管径值必须为大于0的数值！");
				}

				// The setters update the inner pipes. Material must run while base.Name still
				// holds the old material text, since it searches for that text. The trimmed input
				// then overwrites whatever name those setters produced.
				Material = mt.Groups["A"].Value;
				GasDiameter = sCaliber;
				FluidDiameter = yCaliber;

				base.Name = value;
			}
		}
		/// <summary>
		/// 专业类型
		/// </summary>
		[Category("通用设置")]
		[DisplayName("专业类型")]
		[Description("指示构件所属的专业类型")]
		[PropertyOrder(4)]
		[TypeConverter(typeof(AzSpecialityConvert))]
		public override AzSpecialityType SpecialityType
		{
			get
			{
				return base.SpecialityType;
			}
			set
			{
				// The value the base stored is read back and copied, so both pipes hold what the
				// base accepted.
				base.SpecialityType = value;
				_gasPipe.SpecialityType = base.SpecialityType;
				_fluidPipe.SpecialityType = base.SpecialityType;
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
				// System types outside the ventilation and air conditioning category are ignored
				// without an error, so the component and both pipes keep their current system
				// type.
				if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.通风空调)
				{
					base.SystemType = value;
					_gasPipe.SystemType = base.SystemType;
					_fluidPipe.SystemType = base.SystemType;
				}
			}
		}
		/// <summary>
		/// 冷媒管材质
		/// </summary>
		[Category("其它")]
		[DisplayName("材质")]
		[Description("指示冷媒管构件的材质信息。")]
		public string Material
		{
			get { return _gasPipe.Material; }
			set
			{
				// Every lowercase φ is removed before the empty check, so input made only of φ and
				// spaces is rejected.
				value = value.Replace("φ", "").Trim();
				if (string.IsNullOrEmpty(value))
				{
					throw new Exception("冷媒管材质不能为空！");
				}
				// The current material is located in the name and replaced in place; for example,
				// 铜管 Φ25.4/12.7 with 钢管 becomes 钢管 Φ25.4/12.7. This must happen before the pipes
				// change, because the search uses the old material read from the gas pipe.
				int tmpPoint = base.Name.IndexOf(Material);
				base.Name = base.Name.Substring(0, tmpPoint) + value + base.Name.Substring(tmpPoint + Material.Length);
				_gasPipe.Material = value;
				_fluidPipe.Material = value;
			}
		}
		/// <summary>
		/// 冷媒管超高
		/// </summary>
		/// <remarks>
		/// 指示冷媒管构件是否超高。
		/// </remarks>
		[Category("通用设置")]
		[DisplayName("超高")]
		[Description("指示构件是否超高")]
		[PropertyOrder(6)]
		[TypeConverter(typeof(YesNoConvert))]
		public override bool SuperElevation
		{
			get
			{
				return base.SuperElevation;
			}
			set
			{
				base.SuperElevation = value;
				_gasPipe.SuperElevation = base.SuperElevation;
				_fluidPipe.SuperElevation = base.SuperElevation;
			}
		}
		/// <summary>
		/// 获取构件中的气管部分
		/// </summary>
		[Browsable(false)]
		public Pipe GasPipe
		{
			get
			{
				// Returns the owned instance itself, so edits made through it do not pass through
				// this component's setters and do not reach the name or the liquid pipe.
				return _gasPipe;
			}
		}
		/// <summary>
		/// 获取构件中的液管部分
		/// </summary>
		[Browsable(false)]
		public Pipe FluidPipe
		{
			get
			{
				return _fluidPipe;
			}
		}
		/// <summary>
		/// 气管管径
		/// </summary>
		[Category("管径")]
		[DisplayName("气管管径(mm)")]
		[Description("指示冷媒管中气管管径值，单位：mm")]
		public double GasDiameter
		{
			get { return _gasPipe.NormalDiameter; }
			set
			{
				// The value is rounded to three decimals, then the first φ or Φ followed by a
				// number in the name is replaced; for example, 铜管 Φ25.4/12.7 with 19.05 becomes 铜管
				// Φ19.05/12.7. Zero or a negative value throws and leaves everything unchanged.
				value = Math.Round(value, 3);
				if (value > 0)
				{
					Regex rgx1 = new Regex(@"[φΦ]\d+(\.\d+)?");
					base.Name = rgx1.Replace(base.Name, "Φ" + value.ToString(), 1);
					_gasPipe.NormalDiameter = value;
					_gasPipe.OutsideDiameter = value;
				}
				else
				{
					throw new Exception("气管管径值必须大于0！");
				}
			}
		}
		/// <summary>
		/// 液管管径
		/// </summary>
		[Category("管径")]
		[DisplayName("液管管径(mm)")]
		[Description("指示冷媒管中液管管径值，单位：mm")]
		public double FluidDiameter
		{
			get { return _fluidPipe.NormalDiameter; }
			set
			{
				// Follows the same steps as GasDiameter, but replaces the first slash or backslash
				// followed by a number and always writes a forward slash; for example, 铜管
				// Φ25.4/12.7 with 9.525 becomes 铜管 Φ25.4/9.525.
				value = Math.Round(value, 3);
				if (value > 0)
				{
					Regex rgx1 = new Regex(@"[\\/]\d+(\.\d+)?");
					base.Name = rgx1.Replace(base.Name, "/" + value.ToString(), 1);
					_fluidPipe.NormalDiameter = value;
					_fluidPipe.OutsideDiameter = value;
				}
				else
				{
					throw new Exception("液管管径值不能小于0！");
				}
			}
		}
		/// <summary>
		/// 气管保温层厚度值(mm)
		/// </summary>
		/// <remarks>该属性在“是否保温”属性为“是”的情况才生效</remarks>
		[Category("保温")]
		[DisplayName("气管保温厚度(mm)")]
		[Description("指示冷媒管中气管的保温厚度值，值为0代表不保温，单位：mm")]
		public double GasInsulateThickness
		{
			get { return _gasPipe.InsulationThickness; }
			set
			{
				// Zero is accepted and, per the description, means no insulation; only negative
				// values throw. The value goes to the gas pipe alone, and the liquid thickness
				// below follows the same rule.
				if (value < 0)
				{
					throw new Exception("气管保温厚度值不能小于0！");
				}
				_gasPipe.InsulationThickness = value;
			}
		}
		/// <summary>
		/// 液管保温层厚度值(mm)
		/// </summary>
		/// <remarks>该属性在“是否保温”属性为“是”的情况才生效</remarks>
		[Category("保温")]
		[DisplayName("液管保温厚度(mm)")]
		[Description("指示冷媒管中液管的保温厚度值，值为0代表不保温，单位：mm")]
		public double FluidInsulateThickness
		{
			get { return _fluidPipe.InsulationThickness; }
			set
			{
				if (value < 0)
				{
					throw new Exception("液管保温厚度值不能小于0！");
				}
				_fluidPipe.InsulationThickness = value;
			}
		}
		/// <summary>
		/// 是否吊架
		/// </summary>
		[Category("换算")]
		[DisplayName("是否吊架")]
		[Description("指示在工程量计算时冷媒管否要计算支吊架工程量")]
		[TypeConverter(typeof(YesNoConvert))]
		public bool IsHanger
		{
			get
			{
				// This getter and those of the three flags below read the gas pipe only, while
				// their setters write both pipes, so the two agree unless one is changed through
				// GasPipe or FluidPipe.
				return _gasPipe.IsHanger;
			}
			set
			{
				_gasPipe.IsHanger = value;
				_fluidPipe.IsHanger = value;
			}
		}
		/// <summary>
		/// 是否保温
		/// </summary>
		[Category("换算")]
		[DisplayName("是否保温")]
		[Description("指示工程量计算时冷媒管是否要计算保温工程量")]
		[TypeConverter(typeof(YesNoConvert))]
		public bool IsInsulate
		{
			get
			{
				return _gasPipe.IsInsulate;
			}
			set
			{
				_gasPipe.IsInsulate = value;
				_fluidPipe.IsInsulate = value;
			}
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
			get
			{
				return _gasPipe.IsPaint;
			}
			set
			{
				_gasPipe.IsPaint = value;
				_fluidPipe.IsPaint = value;
			}
		}
		/// <summary>
		/// 指示管道是否带有保护层
		/// </summary>
		[Category("换算")]
		[DisplayName("带保护层")]
		[Description("指示管道是否带有保护层。")]
		[TypeConverter(typeof(YesNoConvert))]
		[DefaultValue(false)]
		public bool WithProtectiveLayer
		{
			get
			{
				return _gasPipe.WithProtectiveLayer;
			}
			set
			{
				_gasPipe.WithProtectiveLayer = value;
				_fluidPipe.WithProtectiveLayer = value;
			}
		}
		/// <summary>
		/// 通法线的起点
		/// </summary>
		[Browsable(false)]
		public override Point3D StartPoint
		{
			get
			{
				return base.StartPoint;
			}
			set
			{
				base.StartPoint = value;
				_gasPipe.StartPoint = base.StartPoint;
				_fluidPipe.StartPoint = base.StartPoint;
			}
		}
		/// <summary>
		/// 通法线的终点
		/// </summary>
		/// <remarks>
		///	同通法线保持相同，以保证构件所有处于同一直线上。
		///</remarks>
		[Browsable(false)]
		public override Point3D EndPoint
		{
			get
			{
				return base.EndPoint;
			}
			set
			{
				base.EndPoint = value;
				_gasPipe.EndPoint = base.EndPoint;
				_fluidPipe.EndPoint = base.EndPoint;
			}
		}
		/// <summary>
		/// 实现对象的比较方法
		/// </summary>
		/// <param name="other"></param>
		/// <returns></returns>
		public override int CompareTo(AzComponent other)
		{
			// Components of the same type are cast to AirConditionPipe and ordered by material,
			// then gas diameter, liquid diameter and name, returning at the first difference. For
			// example, equal materials with gas diameters 25.4 and 19.05 give a positive result.
			// Other types use the base ordering.
			if (ComponentType == other.ComponentType)
			{
				AirConditionPipe other2 = (AirConditionPipe)other;
				int ret = Material.CompareTo(other2.Material);
				if (ret == 0)
					ret = GasDiameter.CompareTo(other2.GasDiameter);
				else
					return ret;
				if (ret == 0)
					ret = FluidDiameter.CompareTo(other2.FluidDiameter);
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
			// The flags are written with bool.ToString, which InitComponentProperty reads back
			// with bool.TryParse.
			Dictionary<string, string> dic = base.GetComponentProperty();
			dic.Add("材质", Material);
			dic.Add("气管管径(mm)", GasDiameter.ToString());
			dic.Add("液管管径(mm)", FluidDiameter.ToString());
			dic.Add("气管保温厚度(mm)", GasInsulateThickness.ToString());
			dic.Add("液管保温厚度(mm)", FluidInsulateThickness.ToString());
			dic.Add("是否吊架", IsHanger.ToString());
			dic.Add("是否保温", IsInsulate.ToString());
			dic.Add("是否刷漆", IsPaint.ToString());
			dic.Add("带保护层", WithProtectiveLayer.ToString());
			return dic;
		}
		/// <summary>
		/// 使用指定的字典属性初始化构件属性
		/// </summary>
		/// <param name="dicProperty">属性名-属性值字典对象</param>
		public override void InitComponentProperty(Dictionary<string, string> dicProperty)
		{
			// Base properties are applied first, and Material runs before the diameters. Each
			// value goes through its setter, so a bad number makes double.Parse or the setter
			// throw and stops the remaining keys; flag text that is not a boolean is skipped.
			base.InitComponentProperty(dicProperty);
			if (dicProperty.ContainsKey("材质"))
			{
				Material = dicProperty["材质"];
			}
			if (dicProperty.ContainsKey("气管管径(mm)"))
			{
				GasDiameter = double.Parse(dicProperty["气管管径(mm)"]);
			}
			if (dicProperty.ContainsKey("液管管径(mm)"))
			{
				FluidDiameter = double.Parse(dicProperty["液管管径(mm)"]);
			}
			if (dicProperty.ContainsKey("气管保温厚度(mm)"))
			{
				GasInsulateThickness = double.Parse(dicProperty["气管保温厚度(mm)"]);
			}
			if (dicProperty.ContainsKey("液管保温厚度(mm)"))
			{
				FluidInsulateThickness = double.Parse(dicProperty["液管保温厚度(mm)"]);
			}
			string val;
			bool isTrue;
			if (dicProperty.TryGetValue("是否吊架", out val) && bool.TryParse(val, out isTrue))
			{
				IsHanger = isTrue;
			}
			if (dicProperty.TryGetValue("是否保温", out val) && bool.TryParse(val, out isTrue))
			{
				IsInsulate = isTrue;
			}
			if (dicProperty.TryGetValue("是否刷漆", out val) && bool.TryParse(val, out isTrue))
			{
				IsPaint = isTrue;
			}
			if (dicProperty.TryGetValue("带保护层", out val) && bool.TryParse(val, out isTrue))
			{
				WithProtectiveLayer = isTrue;
			}
			base.Name = Name;
		}
		public override bool ModifyBySystem(BaseData.AzSystemBase systemData)
		{
			if (!base.ModifyBySystem(systemData))
			{
				return false;
			}
			// Returns false unless the base accepts the data and it is HVAC system data. In that
			// case the material and four flags are copied, and the diameters and insulation
			// thicknesses stay as they are.
			if (!(systemData is HvacProjectSystem hvacSys))
				return false;

			Material = hvacSys.Material;
			IsHanger = hvacSys.IsHanger;
			IsInsulate = hvacSys.IsInsulate;
			IsPaint = hvacSys.IsPaint;
			WithProtectiveLayer = hvacSys.WithProtectiveLayer;

			return true;
		}
	}
}
