using System;
using System.ComponentModel;
using System.Xml;

namespace RaldaZa.AzBase3D.Document
{
	/// <summary>
	/// 表达工程属性的类型。
	/// </summary>
	public class ProjectProperty
	{
		/// <summary>
		/// 使用默认参数初始化<see cref="ProjectProperty"/>类的新实例。
		/// </summary>
		public ProjectProperty()
		{
		}

		/// <summary>
		/// <see cref="Name"/>属性存储的成员。
		/// </summary>
		private string _name = "未命名工程";
		/// <summary>
		/// 获取或设置工程的名称。
		/// </summary>
		[DisplayName("工程名称"), Description("指示工程名称的文本值。")]
		public string Name
		{
			get { return _name; }
			set
			{
				// Throws NullReferenceException on null. A blank or whitespace value is ignored,
				// so Name is never set empty through this setter.
				value = value.Trim();
				if (!string.IsNullOrEmpty(value))
				{
					_name = value;
				}
			}
		}

		/// <summary>
		/// <see cref="DevelopUnit"/>属性存储的成员。
		/// </summary>
		private string _developUnit;
		/// <summary>
		/// 获取或设置工程的建设单位。
		/// </summary>
		[DisplayName("建设单位")]
		public string DevelopUnit
		{
			get { return _developUnit; }
			// Null is rejected here by Trim, but the fields start null and ReadDataFromXmlNode can
			// also set them directly.
			set { _developUnit = value.Trim(); }
		}

		/// <summary>
		/// <see cref="DesignUnit"/>属性存储的成员。
		/// </summary>
		private string _designUnit;
		/// <summary>
		/// 获取或设置工程的设计单位。
		/// </summary>
		[DisplayName("设计单位")]
		public string DesignUnit
		{
			get { return _designUnit; }
			set { _designUnit = value.Trim(); }
		}

		/// <summary>
		/// <see cref="ConstructUnit"/>属性存储的成员。
		/// </summary>
		private string _constructUnit;
		/// <summary>
		/// 获取或设置工程的施工单位。
		/// </summary>
		[DisplayName("施工单位")]
		public string ConstructUnit
		{
			get { return _constructUnit; }
			set { _constructUnit = value.Trim(); }
		}

		/// <summary>
		/// <see cref="WriteUnit"/>属性存储的成员。
		/// </summary>
		private string _writeUnit;
		/// <summary>
		/// 获取或设置工程的编制单位。
		/// </summary>
		[DisplayName("编制单位")]
		public string WriteUnit
		{
			get { return _writeUnit; }
			set { _writeUnit = value.Trim(); }
		}

		/// <summary>
		/// <see cref="Writer"/>属性存储的成员。
		/// </summary>
		private string _writer;
		/// <summary>
		/// 获取或设置工程的编制人。
		/// </summary>
		[DisplayName("编制人")]
		public string Writer
		{
			get { return _writer; }
			set { _writer = value.Trim(); }
		}

		/// <summary>
		/// <see cref="WriteDate"/>属性存储的成员。
		/// </summary>
		private DateTime _writeDate = DateTime.Now;
		/// <summary>
		/// 获取或设置工程的编制日期。
		/// </summary>
		[DisplayName("编制日期")]
		public DateTime WriteDate
		{
			get { return _writeDate; }
			set { _writeDate = value; }
		}

		/// <summary>
		/// <see cref="CreateTime"/>属性存储的成员。
		/// </summary>
		private DateTime _createDate = DateTime.Now;
		/// <summary>
		/// 获取当前工程属性的创建时间。
		/// </summary>
		[Browsable(false)]
		public DateTime CreateTime { get { return _createDate; } }

		/// <summary>
		/// 将当前对象中的数据写入到Xml节点中。
		/// </summary>
		/// <param name="nodeParent">当前数据节点的父级节点。</param>
		public void WriteDataToXmlNode(XmlElement nodeParent)
		{
			XmlElement nodeProject = nodeParent.OwnerDocument.CreateElement("ProjProperty");
			nodeProject.SetAttribute("Name", Name);
			nodeProject.SetAttribute("DevelopUnit", DevelopUnit);
			nodeProject.SetAttribute("DesignUnit", DesignUnit);
			nodeProject.SetAttribute("ConstructUnit", ConstructUnit);
			nodeProject.SetAttribute("WriteUnit", WriteUnit);
			nodeProject.SetAttribute("Writer", Writer);
			// The date is written with the current culture's format, so reading it back under
			// another culture can fail to parse.
			nodeProject.SetAttribute("WriteDate", WriteDate.ToString());
			nodeProject.SetAttribute("CreateDate", CreateTime.ToString());
			nodeParent.AppendChild(nodeProject);
		}

		/// <summary>
		/// 从指定的Xml节点中读取数据。
		/// </summary>
		/// <param name="nodeData">数据存储的子节点。</param>
		public void ReadDataFromXmlNode(XmlElement nodeData)
		{
			// Fields are set directly, without the setters, so trimming and the non-empty Name
			// rule are skipped. A missing attribute gives "".
			_name = nodeData.GetAttribute("Name");
			_developUnit = nodeData.GetAttribute("DevelopUnit");
			_designUnit = nodeData.GetAttribute("DesignUnit");
			_constructUnit = nodeData.GetAttribute("ConstructUnit");
			_writeUnit = nodeData.GetAttribute("WriteUnit");
			_writer = nodeData.GetAttribute("Writer");
			// If parsing fails, the field keeps its previous value.
			_writeDate = ParseDate(nodeData.GetAttribute("WriteDate"), _writeDate);
			_createDate = ParseDate(nodeData.GetAttribute("CreateDate"), _createDate);
		}

		private static DateTime ParseDate(string text, DateTime previous)
		{
			DateTime result;
			return DateTime.TryParse(text, out result) ? result : previous;
		}
	}
}
