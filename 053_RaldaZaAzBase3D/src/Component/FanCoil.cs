/*
 * Represents a fan coil unit as a line component whose own property is its installation type,
 * which is written into the initial name and carried through the property dictionary.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using RaldaZa.AzBase3D.AzTypeConvert;
namespace RaldaZa.AzBase3D.Component
{
	/// <summary>
	/// 风机盘管构件类。
	/// </summary>
	public class FanCoil : LineComponent
	{
		private string _installType = "吊顶";
		public FanCoil()
			: base(AzComponentType.风机盘管)
		{
			base.SystemType = AzSystemType.送风;
			// The name is composed only here, giving 风机盘管(吊顶); a later change to InstallType does
			// not rewrite it.
			base.Name = ComponentType.ToString() + "(" + InstallType + ")";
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
				// System types outside the ventilation and air conditioning category are dropped
				// without an error.
				if (ComponentMethod.GetSpecialityCategoryBySystem(value) == AzSpecialityCategory.通风空调)
				{
					base.SystemType = value;
				}
			}
		}
		/// <summary>
		/// 风机的安装类型
		/// </summary>
		[Category("其它")]
		[DisplayName("安装方式")]
		[Description("指示风机盘管的安装方式，从吊顶、壁挂、落地、卡式嵌入中取值。")]
		[TypeConverter(typeof(FanCoilInstallTypeList))]
		[DefaultValue("吊顶")]
		public string InstallType
		{
			get { return _installType; }
			set { _installType = value.Trim(); }
		}
		/// <summary>
		/// 获取构件的特有属性字典
		/// </summary>
		/// <returns>返回特有属性字典</returns>
		public override Dictionary<string, string> GetComponentProperty()
		{
			Dictionary<string, string> dic = base.GetComponentProperty();
			dic.Add("安装方式", InstallType);
			return dic;
		}
		/// <summary>
		/// 使用指定的字典属性初始化构件属性
		/// </summary>
		/// <param name="dicProperty">属性名-属性值字典对象</param>
		public override void InitComponentProperty(Dictionary<string, string> dicProperty)
		{
			base.InitComponentProperty(dicProperty);
			// Reads the same key that GetComponentProperty writes.
			if (dicProperty.ContainsKey("安装方式"))
			{
				InstallType = dicProperty["安装方式"];
			}
		}
	}
}
