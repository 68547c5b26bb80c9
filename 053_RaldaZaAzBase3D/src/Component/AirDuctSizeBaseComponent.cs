/*
 * Models an air duct whose cross-section is either rectangular (width and height) or round
 * (diameter), and keeps those sizes and the size text inside the component name in step. Assigning
 * Name reads the sizes back out of the text. Assigning Width, Height or Diameter rewrites the size
 * text through base.Name, which skips the Name override, so the fields are not parsed again.
 * Diameter's setter zeroes width and height. Width or Height, once both are nonzero, zero the
 * diameter. InitComponentProperty and the protected Set methods write the fields directly and
 * leave the name untouched.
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
	/// 风管基类
	/// </summary>
	public class AirDuctSizeBaseComponent : PointComponent, IAirDuctSize, IWidthUShort, IHeightUShort, IDiameterUShort, IGetSectionPerimeter
	{
		#region 属性
		/// <summary>
		/// 风管名称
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
				// All three sizes are cleared first, so a name matching neither pattern leaves the
				// duct with no size; a failed ushort.TryParse also leaves 0.
				this._width = 0;
				this._height = 0;
				this._diameter = 0;
				base.Name = value;
				// The rectangular pattern is tried before the diameter one; its named groups A and
				// B supply width and height.
				Match m = AzRegex.RgxRectangularCrossSectionSize2.Match(base.Name);
				if(m.Success)
				{
					ushort.TryParse(m.Groups["A"].Value,out this._width);
					ushort.TryParse(m.Groups["B"].Value,out this._height);
				}
				else
				{
					m = AzRegex.RgxDiameter2.Match(base.Name);
					if(m.Success)
					{
						ushort.TryParse(m.Groups["A"].Value,out this._diameter);
					}
				}
			}
		}

		/// <summary>
		/// 系统类型
		/// </summary>
		[Category("通用设置"), DisplayName("系统类型"), Description("构件所属的系统类型")]
		public override AzSystemType SystemType
		{
			get
			{
				return base.SystemType;
			}
			set
			{
				// Only systems whose speciality is 空调风 are accepted; any other value is ignored
				// without an error.
				if(ComponentMethod.GetSpecialityTypeBySystem(value)==AzSpecialityType.空调风)
				{
					base.SystemType = value;
				}
			}
		}

		/// <summary>
		/// 风管宽度
		/// </summary>
		[Category("尺寸"), Description("矩形截面宽度，如为圆形截面此属性值为0,单位为:mm"), DisplayName("宽度(mm)")]
		public virtual ushort Width
		{
			get{ return this._width; }
			set
			{
				if(value==this._width)return;
				if(value==0)
				{
					throw new Exception("“"+this.ComponentType.ToString ()+"”宽度值必须为大于0的数值！");
				}
				this._width=value;
				// The name is rewritten only once both dimensions are nonzero, so turning a round
				// duct rectangular needs both Width and Height set, and the diameter stays until
				// then.
				if(this._width==0||this._height==0)return;
				if(this._diameter>0)
				{
					// For a round duct the first diameter text becomes W*H; if nothing matched,
					// Replace returns the name unchanged and the size is appended instead, e.g.
					// width 630 and height 400 on a name without size text gives "<name> 630*400".
					var newName=AzRegex.RgxDiameter.Replace(base.Name, this._width.ToString() + "*"+this._height.ToString(),1);
					base.Name=(newName == base.Name)? $"{newName} {this._width}*{this._height}":newName;
				}
				else
				{
					var newName=AzRegex.RgxRectangularCrossSectionSize.Replace(base.Name, this._width.ToString()+"*"+this._height.ToString(),1);
					base.Name = (newName == base.Name)? $"{newName} {this._width}*{this._height}":newName;
				}
				// Clearing the diameter after the rename marks the duct as rectangular.
				this._diameter=0;
			}
		}
		
		/// <summary>
		/// 风管高度
		/// </summary>
		[Category("尺寸"), Description("矩形截面高度，如为圆形截面此属性值为0,单位为:mm"), DisplayName("高度(mm)")]
		public virtual ushort Height
		{
			get { return this._height; }
			set
			{
				if(value==this._height)return;
				if(value==0)
				{
					throw new Exception("“"+this.ComponentType.ToString ()+"”高度值必须为大于0的数值！");
				}
				this._height=value;
				if(this._width==0||this._height==0)return;
				// Follows the same renaming rule as the Width setter.
				if(this._diameter>0)
				{
					var newName=AzRegex.RgxDiameter.Replace(base.Name,this._width.ToString()+"*"+this._height.ToString(),1);
					base.Name= (newName==base.Name)? $"{newName} {this.Width}*{this.Height}":newName;
				}
				else
				{
					string newName=AzRegex.RgxRectangularCrossSectionSize.Replace(base.Name, this._width.ToString()+"*"+this._height.ToString(),1);
					base.Name=(newName==base.Name)? $"{newName} {this.Width}*{this.Height}":newName;
				}
				this._diameter=0;
			}
		}

		/// <summary>
		/// 风管直径
		/// </summary>
		[Category("尺寸"), Description("圆形截面直径，如为矩形截面该属性值为0,单位为:mm"), DisplayName("公称直径(mm)")]
		public virtual ushort Diameter
		{
			get{ return this._diameter; }
			set
			{
				if(value==this._diameter)return;
				if(value==0)
				{
					throw new Exception("“"+this.ComponentType.ToString ()+"”截面直径值必须为大于0的整数值！");
				}
				else if(this._diameter==0)
				{
					// Coming from a rectangular shape, the first W*H text becomes d=value;
					// otherwise the existing diameter text is rewritten. In both cases d=value is
					// appended when nothing matched.
					var newName=AzRegex.RgxRectangularCrossSectionSize.Replace(base.Name,"d="+value.ToString(),1);
					base.Name = (newName==base.Name)? $"{newName} d={value}" : newName;
				}
				else
				{
					var newName=AzRegex.RgxDiameter.Replace(base.Name,"d="+value.ToString(),1);
					base.Name = (newName== base.Name) ? $"{newName} d={value}" : newName;
				}
				// A set diameter always zeroes width and height, making the duct round.
				this._diameter=value;
				this._height=0;
				this._width=0;
			}
		}
		#endregion

		#region 字段
		/// <summary>
		/// 风管截面直径，单位mm
		/// </summary>
		private ushort _diameter = 0;

		/// <summary>
		/// 矩形截面宽度，单位mm
		/// </summary>
		private ushort _width=500;
		/// <summary>
		/// 矩形截面高度，单位mm
		/// </summary>
		private ushort _height=500;
		#endregion

		/// <summary>
		/// 构造一个风管类实例
		/// </summary>
		/// <param name="componentType">构件类型</param>
		protected AirDuctSizeBaseComponent(AzComponentType componentType):base(componentType)
		{
			// base.Name goes straight to AzComponent's setter, so this text is not parsed; the
			// sizes come from the field initializers (500, 500, 0).
			base.Name=ComponentType.ToString()+" 500×500";
			// AzComponent's setter also derives the speciality from 排风.
			base.SystemType = AzSystemType.排风;
		}

		#region 方法
		/// <summary>
		/// 比较
		/// </summary>
		/// <param name="other">其他构件</param>
		/// <returns></returns>
		public override int CompareTo(AzComponent other)
		{
			// Within one component type, the cast assumes other is also an
			// AirDuctSizeBaseComponent.
			if(this.ComponentType== other.ComponentType)
			{
				AirDuctSizeBaseComponent d = (AirDuctSizeBaseComponent)other;
				if(this._diameter==0&&d._diameter==0)
				{
					// Rectangular ducts compare by name with the first size text removed, then by
					// width, then by height, so names differing only in size order by the numbers.
					string tempNameA = AzRegex.RgxRectangularCrossSectionSize.Replace(this.Name,"",1);
					string tempNameB= AzRegex.RgxRectangularCrossSectionSize.Replace(other.Name,"",1);
					int result= tempNameA.CompareTo(tempNameB);
					if(result == 0)result=this._width.CompareTo(d._width);
					else return result;
					if(result == 0)result=this._height.CompareTo(d._height);
					return result;
				}
				else if(this._diameter > 0&&d._diameter > 0)
				{
					// Round ducts compare by name without the diameter text, then by diameter.
					string tempNameA = AzRegex.RgxDiameter.Replace (this.Name,"",1); 
					string tempNameB = AzRegex.RgxDiameter.Replace (other.Name,"",1);
					int result=tempNameA.CompareTo(tempNameB);
					if(result == 0)result=this._diameter.CompareTo(d._diameter);
					return result;
				}
				else if(d._diameter > 0)
				{
					// With mixed shapes the round duct sorts first: here this duct is rectangular,
					// so it returns 1.
					return 1;
				}
				else
				{
					// Here this duct is round and other is rectangular.
					return -1;
				}
			}
			else
			{
				return base.CompareTo(other);
			}
		}

		/// <summary>
		/// 获取风管截面周长
		/// </summary>
		/// <returns></returns>
		public double GetSectionPerimeter()
		{
			// Rectangular gives 2(W+H), e.g. 500 and 400 give 1800 mm; the ushort sum is computed
			// as int. Otherwise π·D, e.g. 200 gives about 628.3 mm, or 0 when no size is set.
			if(this._width>0&&this._height>0)return (this._width+this._height)*2;
			else return Math.PI*this._diameter;
		}

		/// <summary>
		/// 获取构件属性集
		/// </summary>
		/// <returns>构件属性名称与属性值组成的字典</returns>
		public override Dictionary<string, string> GetComponentProperty()
		{
			// Adds the three size keys that InitComponentProperty reads back, which DeepClone
			// depends on.
			var dic = base.GetComponentProperty();
			dic.Add("宽度(mm)", this.Width.ToString());
			dic.Add("高度(mm)", this.Height.ToString());
			dic.Add("公称直径(mm)",this.Diameter.ToString ());

			return dic;
		}

		/// <summary>
		/// 初始化风管实例属性
		/// </summary>
		public override void InitComponentProperty(Dictionary<string,string> dicProperty)
		{
			base.InitComponentProperty(dicProperty);

			string strValue;
			ushort width;
			ushort height;
			ushort diameter;
			// Sizes go to the fields, not the setters, so the name is not rewritten and no zero
			// check applies; a missing or unparsable key keeps the current value.
			if(dicProperty.TryGetValue("宽度(mm)", out strValue)&&ushort.TryParse (strValue, out width))
			{
				this._width=width;
			}
			if(dicProperty.TryGetValue("高度(mm)", out strValue)&&ushort.TryParse (strValue, out height))
			{
				this._height=height;
			}
			if(dicProperty.TryGetValue("公称直径(mm)", out strValue)&&ushort.TryParse (strValue, out diameter))
			{
				this._diameter=diameter;
			}
		}
		#endregion

		/// <summary>
		/// These subclass setters skip validation and leave the name as it is.
		/// </summary>
		protected void SetWidth(ushort width)
		{
			this._width=width;
		}

		protected void SetHeight(ushort height)
		{
			this._height=height;
		}

		protected void SetDiameter(ushort diameter)
		{
			this._diameter=diameter;
		}
	}
}
