/*
 * Models a control module: a point component with no sizes of its own, whose system is limited to
 * the 电气工程 category and defaults to 消防报警.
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
	/// 控制模块，较少见构件
	/// </summary>
	public class ControlModule:PointComponent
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
				// Non-electrical systems are ignored without an error.
				if(ComponentMethod.GetSpecialityCategoryBySystem(value)==AzSpecialityCategory.电气工程)
				{
					base.SystemType = value;
				}
			}
		}
		#endregion

		/// <summary>
		/// 初始化一个新的<see cref="ControlModule"/>类的实例。
		/// </summary>
		public ControlModule():base(AzComponentType.控制模块)
		{
			base.SystemType=AzSystemType.消防报警;
		}

		/// <summary>
		/// 获取构件属性集
		/// </summary>
		/// <returns>构件属性名称与属性值组成的字典</returns>
		public override Dictionary<string, string> GetComponentProperty()
		{
			// Adds no keys beyond the base dictionary.
			var dic = base.GetComponentProperty();
			
			return dic;
		}

		/// <summary>
		/// 初始化<see cref="ControlModule"/>构件属性
		/// </summary>
		public override void InitComponentProperty(Dictionary<string,string> dicProperty)
		{
			base.InitComponentProperty(dicProperty);
			// Name and system are re-applied through the properties after the base load, so the
			// name is validated and raises PropertyChanged, and unknown system text makes
			// Enum.Parse throw.
			if(dicProperty.ContainsKey("构件名称")) Name=dicProperty["构件名称"];
			if(dicProperty.ContainsKey("系统类型"))this.SystemType=(AzSystemType)Enum.Parse(typeof(AzSystemType), dicProperty["系统类型"]);

			bool rtlElevation;
			if(dicProperty.ContainsKey("超高")&& bool.TryParse(dicProperty["超高"],out rtlElevation))
				this.SuperElevation=rtlElevation;
		}
	}
}
