/*
 * Base for point components that carry a pipe diameter in millimetres and mirror it as text inside
 * the component name. Setting Name parses the diameter out of the text using AzRegex.RgxPipeName
 * group C. Setting Diameter rewrites or appends that text through base.Name, so the Name override
 * is not re-entered. InitComponentProperty restores the diameter field without touching the name.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Text.RegularExpressions;
using RaldaZa.AzBase3D.AzEnum;
using Path = RaldaZa.NetExtension.StringOperate;

namespace RaldaZa.AzBase3D.Component
{
	/// <summary>
	/// 具有管径的构件基类
	/// </summary>
	public class CaliberBaseComponent:PointComponent,IDiameterDouble
	{
		#region 属性
		/// <summary>
		/// 构件名称
		/// </summary>
		[Category("通用设置"), Description("与构件关联的名称标识文本"), DisplayName("构件名称")]
		public override string Name
		{
			get
			{
				return base.Name;
			}
			set
			{
				value=value.Trim();
				if(value==base.Name)return;
				// If the pipe pattern matches, group C gives the diameter rounded to 3 decimals,
				// e.g. "15.0004" becomes 15, and a zero diameter has its text removed from the
				// name. A name without the pattern sets the diameter to 0.
				Match m=AzRegex.RgxPipeName.Match(value);
				if(m.Success)
				{
					double temp = Math.Round(double.Parse(m.Groups["C"].Value),3);
					base.Name=value;
					this._diameter =temp;
					if(this._diameter==0d)
					{
						base.Name=AzRegex.RgxDiameter.Replace (base.Name,"",1);
					}
						
				}
				else
				{
					base.Name=value;
					this._diameter=0;
				}
			}
		}

		/// <summary>
		/// 系统类型
		/// </summary>
		[Category("通用设置"), DisplayName("系统类型"), Description("构件所属的系统类型")]
		public override AzSystemType SystemType
		{
			get { return base.SystemType; }
			set
			{			
				// Any system outside the 电气工程 category is accepted; electrical systems are
				// ignored.
				if(ComponentMethod.GetSpecialityCategoryBySystem(value)!=AzSpecialityCategory.电气工程)
				{
					base.SystemType = value;
				}
			}
		}

		/// <summary>
		/// 管径
		/// </summary>
		[Category("尺寸"), DisplayName("管径(mm)"), Description("具有管径构件与管道连接处的管径值，单位:mm")]
		public double Diameter
		{
			get{ return _diameter; }
			set
			{
				if(value<0)
				{
					throw new Exception("具有管径构件管径值不能小于0！");
				}
				// The field is stored rounded to 3 decimals, while the name text is built from
				// group B followed by value.
				this._diameter = Math.Round(value,3);
				Match m = AzRegex.RgxPipeName.Match(base.Name);
				if(m.Success)
				{				
					if(this._diameter>0)
						base.Name=AzRegex.RgxDiameter.Replace (base.Name,m.Groups["B"].Value+value.ToString(),1);
					else 
						base.Name=AzRegex.RgxDiameter.Replace (base.Name,"",1);
				}
				else if(this._diameter>0)
				{
					// A name without pipe text gets " DN" and the diameter appended, e.g. 25 gives
					// "<name> DN25"; a zero diameter leaves such a name alone.
					base.Name+=" DN"+this._diameter.ToString();
				}
			}
		}
		#endregion

		#region 字段
		/// <summary>
		/// 管直径，约束单位：mm
		/// </summary>
		private double _diameter=20;
		#endregion
		
		/// <summary>
		/// AzCaliber类构造方法
		/// </summary>
		/// <param name="componentType">构件类型</param>
		/// <param name="caliber">管径</param>
		protected CaliberBaseComponent(AzComponentType componentType,double caliber=20d):base(componentType)
		{
			if(caliber<0)throw new Exception ("管径值必须为大于等于0的数值！");
			this._diameter=caliber;
			base.SystemType=AzSystemType.给水;
			// This is written through AzComponent's setter, so it is not parsed back; with the
			// default caliber the name ends in " DN20".
			base.Name = ComponentType.ToString() +" DN"+Diameter.ToString ();
		}

		#region 方法
		/// <summary>
		/// 比较
		/// </summary>
		/// <param name="other">其他构件</param>
		/// <returns></returns>
		public override int CompareTo(AzComponent other)
		{
			if(this.ComponentType==other.ComponentType)
			{
				// Replace without a count strips every diameter match. Stripped names decide
				// first, then diameters, then full names. The cast assumes a matching type means
				// the same class.
				string tempNameA = AzRegex.RgxDiameter.Replace(Name, "");
				string tempNameB= AzRegex.RgxDiameter.Replace(other.Name, "");
				int result= tempNameA.CompareTo(tempNameB);
				if(result==0)
				{
					CaliberBaseComponent d=(CaliberBaseComponent)other;
					result=this._diameter.CompareTo(d._diameter);
				}
				if(result == 0)result=Name.CompareTo(other.Name);
				return result;
			}
			else
			{
				return base.CompareTo(other);
			}
		}
		
		/// <summary>
		/// 获取构件属性集
		/// </summary>
		/// <returns>构件属性名称与属性值组成的字典</returns>
		public override Dictionary<string, string> GetComponentProperty()
		{
			var dic = base.GetComponentProperty();
			dic.Add("管径(mm)", this.Diameter.ToString ());
			return dic;
		}

		/// <summary>
		/// 初始化管道属性
		/// </summary>
		public override void InitComponentProperty(Dictionary<string,string> dicProperty)
		{
			base.InitComponentProperty(dicProperty);
			
			double caliber;
			string strValue;
			if(dicProperty.TryGetValue("管径(mm)", out strValue)&&double.TryParse (strValue, out caliber))
			{
				// Written straight to the field, so it is not rounded and the name stays as
				// loaded.
				this._diameter=caliber;
			}
		}
		#endregion
	}
}
