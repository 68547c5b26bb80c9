namespace RaldaZa.AzBase3D
{
    /// <summary>水暖系统类型。</summary>
    public enum PlumbingSystem : byte
    {
        /// <summary>
        /// The value 14 makes each member match the number of the member of the same name in
        /// AzSystemType.
        /// </summary>
        采暖蒸汽 = 14,
        采暖回水,
        采暖供水,
        采暖热水回水,
        采暖热水供水,
        热力一次回水管,
        热力一次供水管,
        燃气管,
        消防,
        喷淋,
        给水,
        废水,
        污水,
        循环,
        雨水,
        泵房,
        冷凝水
    }

    /// <summary>配管敷设类别。</summary>
    public enum LayCategory : byte
    {
        未定义,
        明配,
        暗配
    }

    /// <summary>配管敷设位置。</summary>
    public enum LayLocation : byte
    {
        None,
        Ceiling,
        Floor,
        Wall
    }

    /// <summary>配线类型。</summary>
    public enum WiringType : byte
    {
        电线,
        电缆
    }

    /// <summary>配线敷设方式。</summary>
    public enum WiringLayType : byte
    {
        普通,
        桥架,
        Threading,
        UnderGround
    }

    /// <summary>清单、定额规范所属的地区。</summary>
    public enum Province : byte
    {
        未定义,
        全国,
        北京,
        天津,
        河北,
        山西,
        内蒙古,
        辽宁,
        吉林,
        黑龙江,
        上海,
        江苏,
        浙江,
        安徽,
        福建,
        江西,
        山东,
        河南,
        湖北,
        湖南,
        广东,
        广西,
        海南,
        重庆,
        四川,
        贵州,
        云南,
        西藏,
        陕西,
        甘肃,
        青海,
        宁夏,
        新疆
    }

    /// <summary>通风工程采用的验收规范。</summary>
    public enum VentilationAccept : byte
    {
        不需要,
        GB50243_2016
    }

    /// <summary>工程文档的模式。</summary>
    public enum ProjectDocumentPattern : byte
    {
        None,
        AzBIM,
        Create,
        Basic,
        AzFm,
        PunctualFee
    }

    /// <summary>工程量分组方式。</summary>
    public enum QuantityGroupType : byte
    {
        None,
        Floor,
        RegionId,
        System,
        Property,
        TotalValue
    }

    /// <summary>开孔截面类型。</summary>
    public enum OpenHoleCrossSectionType : byte
    {
        圆形,
        矩形
    }

    /// <summary>支吊架换算构件的类型。</summary>
    public enum SupportType : byte
    {
        桥架支吊架,
        配管支吊架,
        管道支吊架,
        风管支吊架
    }

    /// <summary>表面积换算构件的类型。</summary>
    public enum SuperficialAreaType : byte
    {
        通用
    }

    /// <summary>保护层换算构件的类型。</summary>
    public enum ProtectiveLayerType : byte
    {
        通用,
        管道保护层,
        风管保护层
    }

    /// <summary>刷漆换算构件的类型。</summary>
    public enum PaintType : byte
    {
        管道刷漆,
        配管刷漆,
        支吊架刷漆,
        风管刷漆
    }

    /// <summary>保温换算构件的类型。</summary>
    public enum InsulationType : byte
    {
        风管保温,
        管道保温
    }

    /// <summary>工程文档扩展事件的类型。</summary>
    public enum ProjectDocumentExtensibleEventType : byte
    {
        None,
        ProjectSystemChanged
    }

    /// <summary>工程系统中被修改的属性。</summary>
    public enum ProjectSystemPropertyType : byte
    {
        Name,
        SpecialityType,
        SystemType,
        Material
    }
}

namespace RaldaZa.AzBase3D.AzEnum
{
    /// <summary>构件中被修改的属性。</summary>
    public enum ComponentPropertyType : byte
    {
        Name
    }

    /// <summary>实物量的变化类型。</summary>
    public enum PhysicalQuantityChangedType : byte
    {
        Create,
        Delete,
        DataChanged,
        PropertyChanged,
        AddCount,
        RemoveCount
    }
}
