/*
 * Holds one configured rule that maps a component-name keyword to a component type and an install
 * height; BaseConfig builds these from the ComponentTypeMatch section. The constructor validates
 * the height and keeps it as normalized text, and matching is delegated to StringOperate.IsMatch.
 */
using System;
using RaldaZa.NetExtension;				// 调用NetExtension.dll

namespace RaldaZa.AzBase3D.BaseData
	{
	/// <summary>
	/// 构件类型匹配数据
	/// </summary>
	public class ComponentTypeMatch
		{
		#region==========字段============
		/// <summary>类型匹配文本</summary>
		private readonly string _keyword;
		/// <summary>安装高度</summary>
		private readonly string _installHeight;
		
		private readonly AzComponentType _componentType;
		#endregion
		#region==========属性============
		/// <summary>组件类型</summary>
		public AzComponentType ComponentType
			{
			get
				{
				return _componentType;
				}
			}

		/// <summary>安装高度</summary>
		public string InstallHeight
			{
			get
				{
				return _installHeight;
				}
			}

		/// <summary>关键字</summary>
		public string Keyword
			{
			get
				{
				return _keyword;
				}
			}
		#endregion
		#region==========构造函数============
		/// <summary>专业类型匹配构造函数</summary>
		internal ComponentTypeMatch(AzComponentType componentType, string keyword, string installHeight)
			{
			_componentType = componentType;
			_keyword = keyword;

			// Normalizes first: 'h-0.3' becomes 'H-0.3'. A height with H is validated by
			// substituting 3 for H and evaluating, so 'H-0.3' is checked as '3-0.3', but the
			// stored text keeps H. Any other height must be numeric, or construction throws.
			installHeight = installHeight.Trim().ToUpper();
			if(installHeight.Contains("H"))
				{
				double value = 0;
				//判断层高是否能计算出来
				if(StringOperate.CalcSimpleStrValue1(installHeight.Replace("H", "3"), ref value))
					{
					_installHeight = installHeight;
					}
				else
					throw new ApplicationException("带层高的表达式输入不正确，其格式如“H”、“H-0.3”！");
				}
			else if(StringOperate.IsNumeric(installHeight))
				{
				_installHeight = installHeight;
				}
			else
				throw new ApplicationException("不带层高的表达式只允许输入数值！");
			}
		#endregion
		//==========公共成员==========
		/// <summary>判断构件名称是否与关键字匹配</summary>
		public bool IsMatch(string componentName)
			{
			return StringOperate.IsMatch(componentName, _keyword);
			}
		/// <summary>返回字符串</summary>
		public override string ToString()
			{
			return '[' + _componentType.ToString() + ','+_keyword+','+ _installHeight + ']';
			}
		}
	}
