using System.Xml.Serialization;

namespace FENLALIO.Model.ZTFile
{
    /// <summary>
    /// XML 配置文件
    /// </summary>
    [XmlRoot("ZTUrlConfig")]
    public class ZTUrlConfig
    {
        /// <summary>
        /// 服务地址
        /// </summary>
        [XmlElement]
        public string Url { get; set; }
        /// <summary>
        /// 登陆令牌
        /// </summary>
        [XmlElement]
        public string Token { get; set; }
        /// <summary>
        /// 系统环境：81 开发  82 测试  80 正式
        /// </summary>
        [XmlElement]
        public int ModeType { get; set; }
        /// <summary>
        /// 保存配置文件
        /// </summary> 
        public void SaveXmlConfig(string savePath = "")
        {
            // The empty default path is passed through unchanged to the helper, which decides
            // where the file is written.
            bool bRet = FENLALIO.Util.XmlSerializerHelper.SaveXml(this, savePath);
        }
        /// <summary>
        /// 获取配置文件
        /// </summary>
        public static ZTUrlConfig GetXmlModel(string xmlPath)
        {
            // Static, so the settings can be loaded before any ZTUrlConfig instance exists.
            return FENLALIO.Util.XmlSerializerHelper.GetXmlModel<ZTUrlConfig>(xmlPath);
        }
    }
}
