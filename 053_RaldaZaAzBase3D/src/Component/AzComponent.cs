/*
 * Defines the common base for building components and two positional bases on top of it.
 * AzComponent holds a name, a fixed type and group, and a speciality/system pair that its setters
 * keep in step. Properties travel as a string dictionary: GetComponentProperty writes keys that
 * InitComponentProperty reads back. DeepClone rebuilds a component from that dictionary through
 * ComponentMethod.CreateComponent, so subclasses extend both methods together. LineComponent adds
 * start and end points whose Z values are install heights. PointComponent adds one position whose
 * Z is its install height.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using Path = RaldaZa.NetExtension.StringOperate;
using System.Windows.Forms.Design;
using System.Windows;
using RaldaZa.AzBase3D.AzEnum;
using RaldaZa.AzBase3D.EventArg;
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.Component.Renderer.Geometry;
using RaldaZa.AzBase3D.AzTypeConvert;
using RaldaZa.AzBase3D;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.AttributeEx;
using RaldaZa.NetExtension.TypeConvert;
namespace RaldaZa.AzBase3D.Component
{
	/// <summary>
	/// 通用化的构件类
	/// </summary>
	[TypeConverter(typeof(PropertySorter))]
	public class AzComponent : IComparable<AzComponent>, IDeepClone<AzComponent>
	{
		#region 事件
		/// <summary>
		/// 属性改变事件
		/// </summary>
		public event PropertyChangedHandler PropertyChanged;
		/// <summary>
		/// 属性更改时处理函数
		/// </summary>
		public delegate void PropertyChangedHandler (object sender, ComponentPropertyChangedEventArgs e);
		#endregion

		#region 属性
		/// <summary>
		/// 构件名称
		/// </summary>
		[Category("通用设置"),Description("与构件关联的名称标识文本"),DisplayName("构件名称"),PropertyOrder(1)]
		public virtual string Name
		{
			get{ return _name; }
			set
			{
				// The value is trimmed before checking, so a name of only spaces is rejected and
				// surrounding spaces are never stored.
				value = value.Trim();
				if(string.IsNullOrEmpty(value))
				{
					throw new Exception("构件名称不能为空！");
				}
				else if(value==_name)
				{
					// An unchanged name returns early, so PropertyChanged is raised only on a real
					// change.
					return;
				}

				_name = value;		
				this.OnPropertyChanged(ComponentPropertyType.Name);
			}
		}

		/// <summary>
		/// 构件分组
		/// </summary>
		[Category("通用设置"),Description("构件所属的系统组别，由系统默认定义"),DisplayName("构件分组"), Browsable(false),PropertyOrder(2)]
		public AzComponentGroup ComponentGroup
		{get{ return this._componentGroup; }}

		/// <summary>
		/// 计算项目
		/// </summary>
		[Category("通用设置"), Description("计算项目"), DisplayName("计算项目"),Browsable(false)]
		public ComputationalItemType ComputationalItem
		{
			get { return this._computationalItem; }
		}

		[Category("通用设置"), Description("指示构件所属的类型")]
		[DisplayName("构件类型"),PropertyOrder(3)]
		public AzComponentType ComponentType
		{ get { return this._componentType; } }

		/// <summary>
		/// 专业类型
		/// </summary>
		[Category("通用设置"), Description("指示构件所属的专业类型")]
		[DisplayName("专业类型"),PropertyOrder(4)]
		[TypeConverter(typeof(AzSpecialityConvert))]
		public virtual AzSpecialityType SpecialityType
		{
			get{ return this._specialityType; }
			set
			{
				if(value==this._specialityType)return;
				this._specialityType = value;
				// Changing the speciality resets the system to the first system listed for it,
				// keeping the pair consistent.
				this._systemType = ComponentMethod.GetSystemTypes(value)[0];
			}
		}

		/// <summary>
		/// 系统类型
		/// </summary>
		[Category("通用设置"), Description("指示构件所属的系统类型")]
		[DisplayName("系统类型"),PropertyOrder(5)]
		[TypeConverter(typeof(AzSystemConvert))]
		public virtual AzSystemType SystemType
		{
			get{ return this._systemType; }
			set
			{
				// The speciality is derived from the new system and replaced when it differs, so
				// setting the system can change the speciality too.
				AzSpecialityType rtlSpecialityType = ComponentMethod.GetSpecialityTypeBySystem(value);
				if(rtlSpecialityType==this._specialityType)
				{
					this._systemType = value;
				}
				else
				{
					this._systemType = value;
					this._specialityType=rtlSpecialityType;
				}
			}
		}

		/// <summary>
		/// 是否超高
		/// </summary>
		[Category("通用设置"), Description("指示构件是否超高")]
		[DisplayName("超高")]
		[TypeConverter(typeof(YesNoConvert))]
		[PropertyOrder(6)]
		[DefaultValue(false)]
		public virtual bool SuperElevation{ get; set; }
		#endregion

		/// <summary>
		/// 构件名称
		/// </summary>
		private string _name = "";
		/// <summary>
		/// 构件类型
		/// </summary>
		private readonly AzComponentType _componentType;
		/// <summary>
		/// 构件组
		/// </summary>
		private readonly AzComponentGroup _componentGroup;
		/// <summary>
		/// 专业类型
		/// </summary>
		private AzSpecialityType _specialityType;
		/// <summary>
		/// 系统类型
		/// </summary>
		private AzSystemType _systemType;
		/// <summary>
		/// 计算项目
		/// </summary>
		private ComputationalItemType _computationalItem;

		/// <summary>
		/// 初始化一个具有AzComponentType类型的AzComponent实例
		/// </summary>
		/// <param name="componentType">构件类型</param>
		protected AzComponent(AzComponentType componentType) 
		{
			// The name starts as the type text; speciality and system keep their enum defaults
			// until a subclass or caller sets them.
			this._name=componentType.ToString();
			this._componentType=componentType;
			// The group is derived from the type once and cannot change afterwards.
			_componentGroup= ComponentMethod.GetComponentGroupByType(componentType);
			this.SuperElevation=false;
		}

		#region 方法
		/// <summary>
		/// AzComponent类型 别名,此属性主要用于列表显示
		/// </summary>
		/// <returns>名称字符串</returns>
		public virtual string GetDisplayName()
		{
			// A name "X" with SuperElevation true displays as "X(超高)".
			return this.SuperElevation ? this._name + "(超高)" : this._name;
		}

		/// <summary>
		/// 获取构件属性集
		/// </summary>
		/// <returns>构件属性名称与属性值组成的字典</returns>
		public virtual Dictionary<string, string> GetComponentProperty()
		{
			// These keys form the serialised state read by InitComponentProperty. 构件类型 is written
			// but not read back there, because the constructor fixes the type. The speciality is
			// not written, because it is derived from the system on load.
			var dic = new Dictionary<string, string>() { 
				{ "构件名称", this.Name }, 
				{ "构件类型", this.ComponentType.ToString() }, 
				{ "系统类型", this.SystemType.ToString() }, 
				{ "超高", this.SuperElevation.ToString() }, 
				{ "计算项目", this.ComputationalItem.ToString() } };
			return dic;
		}

		/// <summary>
		/// 初始化构件属性
		/// 构件类型,构件组,专业类型构件文本一旦确定不可更改
		/// </summary>
		/// <param name="dicProperty">构件属性集合</param>
		public virtual void InitComponentProperty(Dictionary<string, string> dicProperty)
		{
			if(dicProperty.ContainsKey("构件名称"))
			{
				// Writes the field directly, with no empty check, no PropertyChanged event and no
				// subclass Name override.
				this._name = dicProperty["构件名称"].Trim();
			}
			if(dicProperty.ContainsKey("系统类型"))
			{
				// Enum.TryParse stores the enum default when the text does not parse; the
				// speciality is then always re-derived from whatever system results.
				Enum.TryParse(dicProperty["系统类型"],out this._systemType);
			}
			//最终专业类型确定
			this._specialityType = ComponentMethod.GetSpecialityTypeBySystem(this._systemType);
			if(dicProperty.ContainsKey("计算项目"))
			{
				Enum.TryParse(dicProperty["计算项目"],out this._computationalItem);
			}
			bool superElevation;
			// SuperElevation changes only when the key exists and parses as a bool.
			if(dicProperty.ContainsKey("超高")&&bool.TryParse(dicProperty["超高"], out superElevation))
				this.SuperElevation = superElevation;
		}

		/// <summary>
		/// 根据系统数据修改构件
		/// </summary>
		/// <param name="systemData">系统数据</param>
		/// <returns>修改成功返回true</returns>
		public virtual bool ModifyBySystem(AzSystemBase systemData)
		{
			// This goes through the virtual SystemType setter, so a subclass that filters systems
			// may ignore the value while true is still returned.
			this.SystemType = systemData.SystemType;
			return true;
		}

		/// <summary>
		/// 名称输入验证
		/// </summary>
		/// <param name="newName">构件名称</param>
		/// <returns>名称是否合法，合法返回true</returns>
		public virtual bool VerifyName(string newName)
		{
			// Accepts every name unless a subclass overrides it.
			return true;
		}

		/// <summary>
		/// 获取构件属性中散列值
		/// </summary>
		/// <returns></returns>
		public int GetPropertyHash()
		{
			// The hash input is only the dictionary from GetComponentProperty.
			return Path.GetComponentPropertyHash(this.GetComponentProperty());
		}

		/// <summary>
		/// 返回表示当前构件的字符串
		/// </summary>
		/// <returns>表示当前构件的字符串</returns>
		public override string ToString()
		{
			// Produces the type text, a comma and the name.
			return this._componentType.ToString()+","+this._name;
		}

		/// <summary>
		/// 引发 PropertyChanged 事件
		/// </summary>
		/// <param name="propertyType">更改的属性类型</param>
		protected void OnPropertyChanged(ComponentPropertyType propertyType)
		{
			// The null-conditional call does nothing when no handler is attached.
			this.PropertyChanged?.Invoke(this,new ComponentPropertyChangedEventArgs(propertyType));
		}

		/// <summary>
		/// 快速设置构件名称
		/// </summary>
		/// <param name="newName">构件新名称</param>
		protected void SetComponentName(string newName)
		{
			// Sets the name without trimming, validation or PropertyChanged.
			this._name=newName;
		}
		#endregion

		#region 接口实现
		/// <summary>
		/// 构件比较,用于构件排序
		/// </summary>
		/// <param name="other">其他AzComponent类型</param>
		/// <returns>与另一个构件的排序比较值</returns>
		public virtual int CompareTo(AzComponent other)
		{
			int compareResult;
			// Sorting uses the configured OrderId of each type, then the type enum value, then a
			// culture-sensitive comparison of names.
			ushort componentTypeOrderId=BaseConfig.GetComponentConfig(this._componentType).OrderId;
			compareResult=componentTypeOrderId.CompareTo(BaseConfig.GetComponentConfig(other._componentType).OrderId);
			if(compareResult==0)compareResult=this._componentType.CompareTo(other._componentType);
			if(compareResult==0)
			{
				compareResult=this._name.CompareTo(other._name);
			}
			return compareResult;
		}

		/// <summary>
		/// IDeepClone支持
		/// </summary>
		/// <returns>克隆的构件</returns>
		public AzComponent DeepClone()
		{
			// Cloning round-trips through the property dictionary, so the clone carries only what
			// GetComponentProperty writes.
			return ComponentMethod.CreateComponent(this.GetComponentProperty());
		}
		#endregion
	}

	/// <summary>
	/// 线性构件基类
	/// </summary>
	[TypeConverter(typeof(PropertySorter))]
	public class LineComponent:AzComponent
	{
		/// <summary>
		/// 起始点位置
		/// </summary>
		[Browsable(false)]
		public virtual Point3D StartPoint
		{
			get{ return _startPoint; }
			// A null point is replaced by a new Point3D rather than stored.
			set{ this._startPoint = value == null ? new Point3D() : value; }
		}
		
		/// <summary>
		/// 终止点位置,Z坐标为安装高度
		/// </summary>
		[Browsable(false)]
		public virtual Point3D EndPoint
		{
			get{ return _endPoint; }
			set
			{
				_endPoint = (value == null) ? new Point3D() : value;
			}
		}

		[Category("位置"), DisplayName("起点高度(m)"), 
		Description("指示线性构件起点高度，值为“H”代表同层高，单位：m"),
		TypeConverter(typeof(AzInstallHeightConvert)),PropertyOrder(1000)]
		public double StartInstallHeight
		{
			// Start and end heights are the Z coordinates of the two points, so setting them moves
			// the points vertically.
			get { return this._startPoint.Z; }
			set { this._startPoint.Z=value; }
		}

		[Category("位置"), DisplayName("终点高度(m)"), 
		Description("指示线性构件终点高度，值为“H”代表同层高，单位：m"),
		TypeConverter(typeof(AzInstallHeightConvert)),PropertyOrder(1001)]
		public double EndInstallHeight
		{
			get { return this._endPoint.Z; }
			set { this._endPoint.Z = value; }
		}

		/// <summary>
		/// 构件起始点位置，
		/// 起始点位置Z坐标为安装高度
		/// </summary>
		private Point3D _startPoint=new Point3D();
		
		/// <summary>
		/// 构件终止点位置
		/// 终止点位置Z坐标为安装高度
		/// </summary>
		private Point3D _endPoint=new Point3D();
		
		/// <summary>
		/// 构造线性构件
		/// </summary>
		/// <param name="componentType">构件类型</param>
		public LineComponent(AzComponentType componentType)
		:base(componentType){}

		#region 方法
		/// <summary>
		/// 长度返回方法
		/// </summary>
		/// <returns>返回构件三维长度值</returns>
		public double GetLength()
		{
			// This is the 3D distance, so differing start and end heights add to the length.
			return this._endPoint.DistanceTo(this._startPoint);
		}
		#endregion
	}

	/// <summary>
	/// 点状构件基类
	/// </summary>
	public class PointComponent : AzComponent
	{
		/// <summary>
		/// 设备安装的位置坐标
		/// </summary>
		[Browsable(false)]
		public Point3D Position
		{
			get{ return _position; }
			set
			{
				// Unlike LineComponent, a null position is rejected with an exception.
				if(value==null)throw new Exception("设备安装位置点不能为null！");
				this._position = value;
			}
		}
		
		/// <summary>
		/// 设备安装高度
		/// </summary>
		[Category("位置"), DisplayName("安装高度(m)"), 
		Description("设置安装点构件安装高度值，值为“H”表示同层高，单位:m"),TypeConverter(typeof(AzInstallHeightConvert))]
		public double InstallHeight
		{
			get
			{ 
				// Reads Z of the stored position.
				return this._position.Z;
			}
			set
			{
				// Stores the value as given, so fractional heights in metres
				// are kept.
				this._position.Z = value;
			}
		}

		/// <summary>
		/// 位置
		/// </summary>
		private Point3D _position=new Point3D();

		/// <summary>
		/// 构造实例
		/// </summary>
		/// <param name="componentType">构件类型</param>
		public PointComponent(AzComponentType componentType):base(componentType)
		{
		}
	}

}
