// Stands in for the project's resource file (Properties/Resources.resx), which the tree lacks.
// The three XML documents the code reads are embedded from the Properties/*.xml files beside this
// one: they hold the element structure that the readers walk and no entries, because the product's
// own configuration data is not in the tree. The Excel report templates are not in the tree
// either (null), and Delete is a blank placeholder image.
using System.Drawing;
using System.IO;
using System.Reflection;

namespace RaldaZa.AzBase3D.Properties
{
    internal static class Resources
    {
        /// <summary>系统配置（计量单位换算、构件配置、电气材料等）</summary>
        internal static string AzSystemConfig
        {
            get { return ReadText("AzSystemConfig.xml"); }
        }

        /// <summary>计算参数</summary>
        internal static string CalculateConfig
        {
            get { return ReadText("CalculateConfig.xml"); }
        }

        /// <summary>项目模板（统计条件）</summary>
        internal static string ProjectTemplate
        {
            get { return ReadText("ProjectTemplate.xml"); }
        }

        /// <summary>Excel报表模板（.xlsx），不在源码树中</summary>
        internal static byte[] ReportTemplate
        {
            get { return null; }
        }

        /// <summary>Excel报表模板（.xls），不在源码树中</summary>
        internal static byte[] ReportTemplate03
        {
            get { return null; }
        }

        /// <summary>移除按钮图片（空白占位图）</summary>
        internal static Bitmap Delete
        {
            get { return new Bitmap(16, 16); }
        }

        private static string ReadText(string fileName)
        {
            Assembly assembly = typeof(Resources).Assembly;
            using (Stream stream = assembly.GetManifestResourceStream("RaldaZa.AzBase3D.Properties." + fileName))
            using (StreamReader reader = new StreamReader(stream))
            {
                return reader.ReadToEnd();
            }
        }
    }
}
