//******************************************************************
// 功能说明：管道套管构件类
//******************************************************************
namespace RaldaZa.AzBase3D.Component
{
    using NetExtension;
    using System.Collections.Generic;
    using System.ComponentModel;

    /// <summary>
    /// 管道套管构件类
    /// </summary>
    public class PlumbingCasingPipe : CaliberBaseComponent
    {
        /// <summary>
        /// 构件名称
        /// </summary>
        [Category("通用设置")]
        [Description("与构件关联的名称标识文本")]
        [DisplayName("构件名称")]
        public override string Name
        {
            get { return base.Name; }
            set
            {
                // Stores the name first; the location is then derived from the stored value.
                base.Name = value;
                // Keywords are checked in the order 穿墙, 穿梁, 穿楼板, and the first hit wins. A name
                // with none of them leaves _location unchanged.
                if (Name.Contains("穿墙"))
                    _location = "穿墙";
                else if (Name.Contains("穿梁"))
                    _location = "穿梁";
                else if (Name.Contains("穿楼板"))
                    _location = "穿楼板";
            }
        }

        /// <summary>
        /// 套管类别
        /// </summary>
        [Category("其它")]
        [DisplayName("套管类别")]
        [Description("指示电气套管的安装位置")]
        public CasingPipeType Type { get; set; }

        /// <summary>
        /// 安装位置
        /// </summary>
        [Category("其它")]
        [DisplayName("安装位置")]
        [Description("指示管道套管的安装位置")]
        [TypeConverter(typeof(AzTypeConvert.CasingPipeLocationList))]
        [DefaultValue("穿楼板")]
        public string Location
        {
            get
            {
                return _location;
            }
            set
            {
                value = value.Trim();
                // Assigning the current location is a no-op, so the name is not rewritten.
                if (value == _location)
                    return;
                // Writes base.Name, not Name, so the keyword scan in the Name setter does not run
                // again and cannot override the new value.
                base.Name = StringOperate.ReplaceFirstMatch(base.Name, _location, value);
                // Updated after the rename, because the replacement needs the old location text.
                _location = value;
            }
        }
        /// <summary>
        /// Matches the DefaultValue attribute, and remains the location while the name contains
        /// none of the three keywords.
        /// </summary>
        private string _location = "穿楼板";

        /// <summary>
        /// 构造函数
        /// </summary>
        public PlumbingCasingPipe() : base(AzComponentType.管道套管, 16)
        {
            // The starting name 刚性套管 DN16 contains no location keyword, so _location stays 穿楼板.
            SetComponentName("刚性套管 DN16");
            Type = CasingPipeType.刚性;
            SystemType = AzSystemType.给水;
        }

        /// <summary>
        /// 获取构件的属性列表。
        /// </summary>
        /// <returns>返回一个有键值对组成的字典，其中key为属性名。</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            // Adds two keys to the base dictionary. Dictionary.Add throws if the base result
            // already contains either of them.
            Dictionary<string, string> dic = base.GetComponentProperty();
            dic.Add("套管类别", Type.ToString());
            dic.Add("安装位置", Location);
            return dic;
        }

        /// <summary>
        /// 初始化构件属性。
        /// </summary>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            // The base step runs first. 安装位置 then goes through the Location setter, so the name is
            // rewritten to match.
            base.InitComponentProperty(dicProperty);
            if (dicProperty.ContainsKey("套管类别"))
            {
                // Enum.Parse throws if the stored text is not a CasingPipeType name.
                Type = (CasingPipeType)System.Enum.Parse(typeof(CasingPipeType), dicProperty["套管类别"]);
            }
            if (dicProperty.ContainsKey("安装位置"))
            {
                // The value is trimmed and applied only if it differs from the location already
                // derived.
                Location = dicProperty["安装位置"];
            }
        }
    }
}
