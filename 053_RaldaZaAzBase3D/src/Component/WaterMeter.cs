//******************************************************************
// 方法说明：水表构件类
//******************************************************************
using System.Collections.Generic;
using System.ComponentModel;
using RaldaZa.NetExtension;

namespace RaldaZa.AzBase3D.Component
{
    /// <summary>
    /// 水表构件类
    /// </summary>
    public class WaterMeter : CaliberBaseComponent
    {
        /// <summary>
        /// 连接方式
        /// </summary>
        /// <value>返回连接方式。</value>
        [Category("其它")]
        [DisplayName("连接方式")]
        [Description("水表与管道的连接方式")]
        public string ConnectType { get; set; }
        /// <summary>
        /// 构造函数
        /// 水表
        /// </summary>
        public WaterMeter() : base(AzComponentType.水表, 20)
        {
            // Starts as an empty string, so GetComponentProperty adds an empty 连接方式 rather than
            // null.
            ConnectType = "";
        }
        /// <summary>
        /// 获取构件的属性列表。
        /// </summary>
        /// <returns>返回一个有键值对组成的字典，其中key为属性名。</returns>
        public override Dictionary<string, string> GetComponentProperty()
        {
            // Extends the base dictionary. Dictionary.Add throws if the base result already holds
            // 连接方式.
            Dictionary<string, string> dic = base.GetComponentProperty();
            dic.Add("连接方式", ConnectType);
            return dic;
        }

        /// <summary>
        /// 初始化构件属性。
        /// </summary>
        public override void InitComponentProperty(Dictionary<string, string> dicProperty)
        {
            // The base keys are restored first. 连接方式 is then copied as is, and a missing key keeps
            // the current value.
            base.InitComponentProperty(dicProperty);
            if (dicProperty.ContainsKey("连接方式"))
            {
                // Copied without trimming or checking, so the value comes back exactly as it was
                // stored.
                ConnectType = dicProperty["连接方式"];
            }
        }
    }
}
