using RaldaZa.NetExtension.DataEx;
using System;

namespace RaldaZa.AzBase3D.Document
{
	/// <summary>
	/// 分组数据组别参数。
	/// </summary>
	public class PhysicalGroupParameter
	{
		/// <summary>
		/// <see cref="PropertyName"/>属性存储的成员。
		/// </summary>
		private string _propertyName = "";

		/// <summary>
		/// <see cref="GroupType"/>属性存储的成员。
		/// </summary>
		private QuantityGroupType _groupType = QuantityGroupType.None;

		/// <summary>
		/// 当前使用的分组类型。
		/// </summary>
		public QuantityGroupType GroupType { get { return _groupType; } }

		/// <summary>
		/// 按属性分组时使用的构件属性名称。
		/// </summary>
		public string PropertyName { get { return _propertyName; } }

		/// <summary>
		/// 使用指定的参数初始化类型<see cref="PhysicalGroupParameter"/>的新实例。
		/// </summary>
		/// <param name="groupType">分组类型。</param>
		/// <param name="propertyName">构件属性名称，该参数只有在<paramref name="groupType"/>值等于<c>QuantityGroupType.Property</c>
		/// 时才有效，其他情况该值会被忽略。</param>
		public PhysicalGroupParameter(QuantityGroupType groupType, string propertyName="")
		{
			if (groupType == QuantityGroupType.Property)
			{
				// A Property group needs a property name to look up in the property dictionary.
				// Whitespace-only names are rejected.
				if (string.IsNullOrWhiteSpace(propertyName))
				{
					throw new Exception("构造函数参数“groupType”值为“QuantityGroupType.Property”时，参数“propertyName”不能为空！");
				}
				// The name is trimmed, so " 直径 " and "直径" compare equal both here and in the
				// duplicate check in CreateGroup.
				_propertyName = propertyName.Trim();
			}
			// For other group types the name is ignored and stays "", so ToString gives for
			// example "[Floor,]".
			_groupType = groupType;
		}

		/// <summary>
		/// 获取当前对象包含的组类型和属性名称。
		/// </summary>
		/// <returns><see cref="System.String"/>类型，当前对象的描述字符串。</returns>
		public override string ToString()
		{
			return "[" + _groupType.ToString() + "," + _propertyName + "]";
		}
	}
}
