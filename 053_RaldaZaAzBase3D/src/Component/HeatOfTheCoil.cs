/*
 * Represents an underfloor heating coil as a line component with free-text material, connection
 * type and coil form, and limits its system type to the plumbing and heating category. Only
 * material and coil form are added to the property dictionary, but initialization also reads the
 * name, connection type and system type.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
namespace RaldaZa.AzBase3D.Component
{
	/// <summary>
	/// 地热盘管
	/// </summary>
	public class HeatOfTheCoil : LineComponent
	{
		private string _junction = "";
		private string _coilForm = "";
		private string _material = "";
		public HeatOfTheCoil()
			: base(AzComponentType.地热盘管)
		{
		}
		/// <summary>
		/// 构件的类型信息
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
				// Values from other categories are ignored without an error, so a system type
				// parsed in InitComponentProperty may not be applied.
				if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.水暖工程)
				{
					base.SystemType = value;
				}
			}
		}
		/// <summary>
		/// 地热盘管材质
		/// </summary>
		[Category("其它")]
		[DisplayName("材质")]
		[Description("地热盘管的材质信息,一般不需要此属性")]
		public string Material
		{
			get
			{
				return _material;
			}
			set
			{
				// Null or whitespace becomes an empty string; other values are trimmed.
				_material = string.IsNullOrWhiteSpace(value) ? "" : value.Trim();
			}
		}
		/// <summary>
		/// 地热盘管连接方式
		/// </summary>
		[Category("其它")]
		[DisplayName("连接方式")]
		[Description("管道连接方式同管道所属系统，一般不需要用户设置")]
		public string ConnectType
		{
			get
			{
				return _junction;
			}
			set
			{
				// Unlike Material, this calls Trim directly, so a null value throws.
				_junction = value.Trim();
			}
		}
		/// <summary>
		/// 盘管形式如：单回转,双回转,跨越式,往复式,直列式,异形
		/// </summary>
		[Category("其它")]
		[DisplayName("盘管形式")]
		[Description("盘管形式如：单回转,双回转,跨越式,往复式,直列式,异形")]
		public string CoilForm
		{
			get
			{
				return _coilForm;
			}
			set
			{
				_coilForm = value.Trim();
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
			dic.Add("盘管形式", CoilForm);
			return dic;
		}
		/// <summary>
		/// 使用指定的字典属性初始化构件属性
		/// </summary>
		/// <param name="dicProperty">属性名-属性值字典对象</param>
		public override void InitComponentProperty(Dictionary<string, string> dicProperty)
		{
			base.InitComponentProperty(dicProperty);
			if (dicProperty.ContainsKey("构件名称"))
			{
				Name = dicProperty["构件名称"];
			}
			if (dicProperty.ContainsKey("连接方式"))
			{
				ConnectType = dicProperty["连接方式"];
			}
			if (dicProperty.ContainsKey("材质"))
			{
				Material = dicProperty["材质"];
			}
			if (dicProperty.ContainsKey("系统类型"))
			{
				// Enum.Parse throws when the text is not an AzSystemType member name, and a parsed
				// value still has to pass the category filter.
				SystemType = (AzSystemType)Enum.Parse(typeof(AzSystemType), dicProperty["系统类型"]);
			}
			if (dicProperty.ContainsKey("盘管形式"))
			{
				CoilForm = dicProperty["盘管形式"];
			}
		}
	}
}
