/*
 * Turns embedded string resources into new XmlDocument objects by encoding each to UTF-8 and
 * loading it from a memory stream. Every call parses again, and each caller gets its own document.
 * BaseConfig reads the system configuration this way; the Excel report templates are returned as
 * raw resource bytes.
 */
using System.IO;
using System.Text;
using System.Xml;
using RaldaZa.AzBase3D.Properties;

namespace RaldaZa.AzBase3D.BaseData
	{
	/// <summary>项目配置文件类</summary>
	public static class ConfigFile
		{
		/// <summary>获取计算参数文件对象</summary>
		public static XmlDocument GetCalculateParamFile()
			{
			var xmlDoc = new XmlDocument();

			byte[] byte1 = Encoding.UTF8.GetBytes(Resources.CalculateConfig);
			using(var ms = new MemoryStream(byte1))
				{
				xmlDoc.Load(ms);
				}
			return xmlDoc;
			}

		/// <summary>获取项目模板文件对象</summary>
		public static XmlDocument GetProjectTemplate()
			{
			var xmlDoc = new XmlDocument();

			byte[] byte1 = Encoding.UTF8.GetBytes(Resources.ProjectTemplate);
			using(var ms = new MemoryStream(byte1))
				{
				xmlDoc.Load(ms);
				}
			return xmlDoc;
			}
		/// <summary>
		/// 获取系统配置文件对象
		/// </summary>
		/// <returns></returns>
		public static XmlDocument GetSystemConfigFile()
			{
			var xmlDoc = new XmlDocument();

			byte[] byte1 = Encoding.UTF8.GetBytes(Resources.AzSystemConfig);
			using(var ms = new MemoryStream(byte1))
				{
				xmlDoc.Load(ms);
				}
			return xmlDoc;
			}
		/// <summary>获取Excel报表模板</summary>
		public static byte[] GetExcelReporterTemplate(ExcelFileVersion fileVersion)
			{
			// Any version other than Excel2003_xls gets the default template.
			if(fileVersion == ExcelFileVersion.Excel2003_xls)
				return Resources.ReportTemplate03;
			return Resources.ReportTemplate;
			}
		}
	}
