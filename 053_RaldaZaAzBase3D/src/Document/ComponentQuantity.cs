using System;
using RaldaZa.NetExtension;

namespace RaldaZa.AzBase3D.Document
{
	/// <summary>
	/// 一个构件的某个工程量项目。
	/// </summary>
	public class ComponentQuantity
	{
		/// <summary>
		/// 构件的图元唯一标识。
		/// </summary>
		private readonly string _graphicId;
		/// <summary>
		/// 获取当前构件的图元唯一标识。
		/// </summary>
		public string GraphicId { get { return _graphicId; } }

		#region 工程指标属性

		/// <summary>
		/// 构件所属的楼层。
		/// </summary>
		private readonly sbyte _floorNum;
		/// <summary>
		/// 获取当前构件所属的楼层ID。
		/// </summary>
		public sbyte FloorNum { get { return _floorNum; } }

		/// <summary>
		/// 构件所属的专业系统。
		/// </summary>
		private readonly int _systemId;
		/// <summary>
		/// 获取当前构件所属的专业系统。
		/// </summary>
		public int SystemId { get { return _systemId; } }

		/// <summary>
		/// 构件的属性ID。
		/// </summary>
		private readonly int _propertyId;
		/// <summary>
		/// 获取当前构件所属的属性ID。
		/// </summary>
		public int PropertyId { get { return _propertyId; } }

		/// <summary>
		/// <see cref="Formula"/>属性存储的成员。
		/// </summary>
		private string _formula = "";
		/// <summary>
		/// 获取或设置当前构件的工程量公式(1,2*3)。
		/// </summary>
		public string Formula
		{
			get { return _formula; }
			set
			{
				value = value.Trim();
				// An empty or unchanged formula is ignored. A formula that cannot be evaluated is
				// also ignored, and the old formula and quantity stay.
				if (value.Length <= 0 || value == _formula) return;
				if (StringOperate.IsNumeric(value))
				{
					//可按数字计算工程量
					_quantity = Convert.ToDouble(value) * _multiple;
					_formula = value;
					return;
				}
				double tempValue = 0;
				if (StringOperate.CalcSimpleStrValue7(value, ref tempValue))
				{//可按公式计算
					_quantity = tempValue * _multiple;
					_formula = value;
				}
			}
		}

		/// <summary>
		/// <see cref="Multiple"/>属性存储的成员。
		/// </summary>
		private int _multiple = 1;
		/// <summary>
		/// 获取或设置当前构件工程量的复用次数。
		/// </summary>
		public int Multiple
		{
			get { return _multiple; }
			set
			{
				if (value == _multiple) return;
				//下面先去除原先的倍数再乘以新的倍数数。
				_quantity /= _multiple;
				_multiple = value < 2 ? 1 : value;
				_quantity *= _multiple;
			}
		}

		/// <summary>
		/// <see cref="Quantity"/>属性存储的成员。
		/// </summary>
		private double _quantity;
		/// <summary>
		/// 获取构件的工程量计算值。
		/// </summary>
		public double Quantity { get { return _quantity; } }

		/// <summary>
		/// 构件对应的区域ID。该属性的取值与构件本身无关，用于
		/// 存储全局工程量分区信息。
		/// </summary>
		private long _regionId;
		/// <summary>
		/// 构件对应的区域ID。该属性的取值与构件本身无关，用于
		/// 存储全局工程量分区信息。
		/// </summary>
		public long RegionId { get { return _regionId; } }

		#endregion

		/// <summary>
		/// 使用指定的参数初始化类型<see cref="ComponentQuantity"/>的新实例。
		/// </summary>
		/// <param name="graphicId">构件的图元唯一标识。</param>
		/// <param name="floorNum">构件所属的楼层。</param>
		/// <param name="systemId">构件所属的系统。</param>
		/// <param name="propertyId">构件所属的安装属性。</param>
		/// <param name="regionId">构件对应的工程量分区ID。</param>
		public ComponentQuantity(string graphicId, sbyte floorNum
			, int systemId, int propertyId, long regionId = 0)
		{
			_graphicId = graphicId;
			_floorNum = floorNum;
			_systemId = systemId;
			_propertyId = propertyId;
			_regionId = regionId;
		}

		/// <summary>
		/// 使用指定的对象更新当前对象的数据。
		/// </summary>
		/// <param name="otherQuantity">更新数据的提供方。</param>
		public void Update(ComponentQuantity otherQuantity)
		{
			// Equals is reference equality unless it is overridden elsewhere.
			if (this.Equals(otherQuantity)) return; //相等
			//不是指定构件数据忽略
			if (_propertyId != otherQuantity._propertyId || _systemId != otherQuantity._systemId 
				|| _graphicId != otherQuantity._graphicId) return;
			//更新计算表达式
			_formula = otherQuantity._formula;
			//更新复用参数
			_multiple = otherQuantity._multiple;
			//重新计算工程量
			_quantity = otherQuantity._quantity;
			//更新区域Id
			_regionId = otherQuantity._regionId;
		}

		/// <summary>
		/// 获取当前对象包含的组和工程量数据描述。
		/// </summary>
		/// <returns><see cref="System.String"/>类型，当前对象的描述字符串。</returns>
		public override string ToString()
		{
			return _graphicId + "("+PropertyId +"):"+Formula +"*"+ Multiple.ToString()+"="+Quantity.ToString();
		}
	}
}
