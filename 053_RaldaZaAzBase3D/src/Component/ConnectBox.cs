/*
 * Models an electrical junction box as a point component with width, height and thickness in
 * millimetres, defaulting to 305 × 305 × 78. Its system is limited to the 电气工程 category. Its sizes
 * round-trip through the property dictionary under the same keys in GetComponentProperty and
 * InitComponentProperty.
 */
using RaldaZa.AzBase3D.AzEnum;
using System.ComponentModel;
using System;
using System.Collections.Generic;
using Path = RaldaZa.NetExtension.StringOperate;
using RaldaZa.NetExtension.AttributeEx;
using RaldaZa.NetExtension.TypeConvert;
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.AzTypeConvert;

namespace RaldaZa.AzBase3D.Component
{
	/// <summary>
	/// 接线箱
	/// </summary>
	public class ConnectBox:PointComponent
	{
		#region 属性
		/// <summary>
		/// 系统类型
		/// </summary>
		[Category("通用设置"),
		DisplayName("系统类型"),
		Description("构件所属的系统类型")]
		public override AzSystemType SystemType
		{
			get { return base.SystemType; }
			set
			{
				// Non-electrical systems are ignored rather than rejected.
				if(ComponentMethod.GetSpecialityCategoryBySystem(value)==AzSpecialityCategory.电气工程)
				{
					base.SystemType = value;
				}
			}
		}

		/// <summary>
		/// 接线箱宽度
		/// </summary>
		[Category("尺寸")]
		[DisplayName("宽度(mm)")]
		[Description("指示接线箱宽度尺寸，单位：mm")]
		public ushort Width
		{
			// Width, Height and Thickness each reject 0 with an exception; any other ushort is
			// stored as given.
			get { return this._width; }
			set 
			{
				if(value==0)throw new Exception("接线箱宽度值必须为大于0的整数。");
				_width = value;
			}
		}

		/// <summary>
		/// 接线箱高度
		/// </summary>
		[Category("尺寸")]
		[DisplayName("高度(mm)")]
		[Description("指示接线箱高度尺寸，单位：mm")]
		public ushort Height
		{
			get { return this._height; }
			set 
			{
				if(value==0)throw new Exception("接线箱高度值必须为大于0的整数。");
				_height = value;
			}
		}

		/// <summary>
		/// 接线箱厚度
		/// </summary>
		[Category("尺寸")]
		[DisplayName("厚度(mm)")]
		[Description("指示接线箱厚度尺寸，单位：mm")]
		public ushort Thickness
		{
			get { return this._thickness; }
			set 
			{
				if(value==0)throw new Exception("接线箱厚度值必须为大于0的整数。");
				_thickness = value;
			}
		}
		#endregion

		#region 构造
		/// <summary>
		/// 接线箱
		/// </summary>
		public ConnectBox():base(AzComponentType.接线箱)
		{
			// The speciality setter first resets the system to the first system of 弱电. The next
			// line then picks 消防报警 and derives the speciality from it again.
			base.SpecialityType = AzSpecialityType.弱电;
			base.SystemType = AzSystemType.消防报警;
		}
		#endregion

		#region 方法
		/// <summary>
		/// 获取构件属性集
		/// </summary>
		/// <returns>构件属性名称与属性值组成的字典</returns>
		public override Dictionary<string, string> GetComponentProperty()
		{
			Dictionary<string, string> dic = base.GetComponentProperty();
			dic.Add("宽度(mm)", Width.ToString());
			dic.Add("高度(mm)", Height.ToString());
			dic.Add("厚度(mm)", Thickness.ToString());
			return dic;
		}

		/// <summary>
		/// 初始化接线箱属性
		/// </summary>
		public override void InitComponentProperty(Dictionary<string,string> dicProperty)
		{	
			base.InitComponentProperty(dicProperty);
			// Name and system are applied again through the properties after the base load. The
			// name gets trimming, the empty check and PropertyChanged. Enum.Parse throws on
			// unknown system text, and a non-electrical system is ignored.
			if(dicProperty.ContainsKey("构件名称")) Name=dicProperty["构件名称"];
			if(dicProperty.ContainsKey("系统类型"))this.SystemType=(AzSystemType)Enum.Parse(typeof(AzSystemType), dicProperty["系统类型"]);
			// Sizes go straight into the fields, bypassing the setters' nonzero check;
			// ushort.TryParse stores 0 when the text does not parse.
			if(dicProperty.ContainsKey("宽度(mm)"))ushort.TryParse(dicProperty["宽度(mm)"], out _width);
			if(dicProperty.ContainsKey("高度(mm)"))ushort.TryParse(dicProperty["高度(mm)"], out _height);
			if(dicProperty.ContainsKey("厚度(mm)"))ushort.TryParse(dicProperty["厚度(mm)"],out _thickness);

			bool rtlElevation;
			if(dicProperty.ContainsKey("超高")&&bool.TryParse(dicProperty["超高"],out rtlElevation))
				this.SuperElevation=rtlElevation;
		}
		#endregion

		#region 字段
		/// <summary>
		/// 接线箱宽度,单位:mm
		/// </summary>
		private ushort _width=305;
		/// <summary>
		/// 接线箱高度,单位:mm
		/// </summary>
		private ushort _height=305;
		/// <summary>
		/// 接线箱深度,单位:mm
		/// </summary>
		private ushort _thickness=78;
		#endregion
	}
}
