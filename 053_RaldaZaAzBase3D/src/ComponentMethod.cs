/*
 * A static lookup hub for building-services model components: it maps each component type to its
 * group, its runtime class and a factory, maps each system type to a speciality category and
 * speciality type, and gives default pipe materials and membership tests that sort component types
 * into handling classes. All tables are static and filled during type initialization; no method
 * here changes them afterwards, so callers only read them. A typical path runs from a type name
 * through GetComponentType to CreateComponent, and from there to reflection over the class's
 * properties to find value types. The rest parses wiring model text and electrical conduit laying
 * codes, and checks user-written property expressions and installation-height formulas.
 */
using System;
using RaldaZa.NetExtension;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.Reflection;
using System.ComponentModel;
using RaldaZa.AzBase3D.Component;
using RaldaZa.AzBase3D.BaseData;
using RaldaZa.AzBase3D.Component.Renderer.Geometry;
using RaldaZa.AzBase3D.CalcParameter;

namespace RaldaZa.AzBase3D
{
    /// <summary>
    /// 构件相关计算全合一
    /// </summary>
    public static class ComponentMethod
    {
        #region 静态构造函数
        /// <summary>
        /// 构造函数
        /// </summary>
        static ComponentMethod()
        {
            // Static field initializers run before this constructor body, even though they appear
            // below it in the file, so both dictionaries already exist here. This entry pairs 未定义
            // with 未定义, so system lookups can hit it and GetSpecialityTypes also returns 未定义.
            dicSystemMapping.Add(AzSystemType.未定义, new KeyValuePair<AzSpecialityCategory, AzSpecialityType>(AzSpecialityCategory.未定义, AzSpecialityType.未定义));

            // Each ElectricalSystem name is parsed as an AzSystemType name. A name that
            // AzSystemType lacks makes Enum.Parse throw, and the type then fails to initialize.
            // Grouping uses the AzSystemType number, not the ElectricalSystem one: 1 to 5 become
            // 强电, 6 to 13 become 弱电, and any other number is skipped with no entry.
            foreach (var item in Enum.GetNames(typeof(ElectricalSystem)))
            {
                AzSystemType systemType = (AzSystemType)Enum.Parse(typeof(AzSystemType), item);
                // Boxes the enum and reads its underlying integer, so the range tests below
                // compare plain numbers.
                int systemTypeValue = Convert.ToInt32(systemType);
                if (systemTypeValue >= 1 && systemTypeValue <= 5)
                {
                    dicSystemMapping.Add(systemType, new KeyValuePair<AzSpecialityCategory, AzSpecialityType>(AzSpecialityCategory.电气工程, AzSpecialityType.强电));
                }
                else if (systemTypeValue >= 6 && systemTypeValue <= 13)
                {
                    dicSystemMapping.Add(systemType, new KeyValuePair<AzSpecialityCategory, AzSpecialityType>(AzSpecialityCategory.电气工程, AzSpecialityType.弱电));
                }
            }

            // Set on its own, outside the range checks; ElectricalSystem's range 1..5 already holds it.
            dicSystemMapping[AzSystemType.防雷接地] = new KeyValuePair<AzSpecialityCategory, AzSpecialityType>(AzSpecialityCategory.电气工程, AzSpecialityType.强电);

            // Dictionary.Add throws on a key already present. A PlumbingSystem name whose
            // AzSystemType is already mapped, for example by the indexer write just above, would
            // stop type initialization. Ranges by AzSystemType number: 14 to 20 are 采暖, exactly 21
            // is 燃气, 22 to 23 are 消防, 24 to 30 are 给排水, and any other number is skipped.
            foreach (var item in Enum.GetNames(typeof(PlumbingSystem)))
            {
                AzSystemType systemType = (AzSystemType)Enum.Parse(typeof(AzSystemType), item);
                int systemTypeValue = Convert.ToInt32(systemType);
                // Worked case: a name whose AzSystemType number is 21 fails this test, passes the
                // next one, and is stored as (水暖工程, 燃气).
                if (systemTypeValue >= 14 && systemTypeValue <= 20)
                {
                    dicSystemMapping.Add(systemType, new KeyValuePair<AzSpecialityCategory, AzSpecialityType>(AzSpecialityCategory.水暖工程, AzSpecialityType.采暖));
                }
                else if (systemTypeValue == 21)
                {
                    dicSystemMapping.Add(systemType, new KeyValuePair<AzSpecialityCategory, AzSpecialityType>(AzSpecialityCategory.水暖工程, AzSpecialityType.燃气));
                }
                else if (systemTypeValue >= 22 && systemTypeValue <= 23)
                {
                    dicSystemMapping.Add(systemType, new KeyValuePair<AzSpecialityCategory, AzSpecialityType>(AzSpecialityCategory.水暖工程, AzSpecialityType.消防));
                }
                else if (systemTypeValue >= 24 && systemTypeValue <= 30)
                {
                    dicSystemMapping.Add(systemType, new KeyValuePair<AzSpecialityCategory, AzSpecialityType>(AzSpecialityCategory.水暖工程, AzSpecialityType.给排水));
                }
            }

            // Same pattern for HVAC names: numbers 31 to 48 map to (通风空调, 空调风), 49 to 56 map to
            // (通风空调, 空调水), and anything else gets no entry.
            foreach (var item in Enum.GetNames(typeof(HVACSystem)))
            {
                AzSystemType systemType = (AzSystemType)Enum.Parse(typeof(AzSystemType), item);
                int systemTypeValue = Convert.ToInt32(systemType);
                if (systemTypeValue >= 31 && systemTypeValue <= 48)
                {
                    dicSystemMapping.Add(systemType, new KeyValuePair<AzSpecialityCategory, AzSpecialityType>(AzSpecialityCategory.通风空调, AzSpecialityType.空调风));
                }
                else if (systemTypeValue >= 49 && systemTypeValue <= 56)
                {
                    dicSystemMapping.Add(systemType, new KeyValuePair<AzSpecialityCategory, AzSpecialityType>(AzSpecialityCategory.通风空调, AzSpecialityType.空调水));
                }
            }

            // Builds a map from each AzComponentType name to its value. The default string
            // comparer is ordinal and case-sensitive, so GetComponentType only resolves exact enum
            // names.
            foreach (var item in Enum.GetNames(typeof(AzComponentType)))
            {
                dicComponentTypeMapping.Add(item, (AzComponentType)Enum.Parse(typeof(AzComponentType), item));
            }
            // Once 未定义 is removed, that name is no longer a key. GetComponentType still answers
            // 未定义 for it, through its fallback rather than through a table hit.
            dicComponentTypeMapping.Remove(AzComponentType.未定义.ToString());
        }
        #endregion

        #region 静态字段

        /// <summary>
        /// 专业系统与系统管材对于表
        /// </summary>
        private readonly static Dictionary<AzSystemType, string> dicSystemMaterial = new Dictionary<AzSystemType, string>(36)
        {
            { AzSystemType.SJG, "钢塑管" },
            { AzSystemType.XSJ, "PVC-U" },
            { AzSystemType.XFJ, "PVC-U" },
            { AzSystemType.S, "钢管" },
            { AzSystemType.F, "PVC-U" },
            { AzSystemType.Z, "铸铁" },
            { AzSystemType.QT, "PVC-U" },
            { AzSystemType.L, "钢管" },
            { AzSystemType.LXG, "钢管" },
            { AzSystemType.JRG, "钢管" },
            { AzSystemType.SG, "钢管" },
            { AzSystemType.LHG, "钢管" },
            { AzSystemType.LXP, "钢管" },
            { AzSystemType.JRP, "钢管" },
            { AzSystemType.LHP, "钢管" },
            { AzSystemType.YJG, "钢管" },
            { AzSystemType.YJGQD, "镀锌钢管" },
            { AzSystemType.FYGJ, "镀锌钢板" },
            { AzSystemType.FYGJQD, "镀锌钢板" },
            { AzSystemType.WJJ, "镀锌钢板" },
            { AzSystemType.WJJQD, "镀锌钢板" },
            { AzSystemType.SJJ, "镀锌钢板" },
            { AzSystemType.SJJQD, "镀锌钢板" },
            { AzSystemType.FYJ, "镀锌钢板" },
            { AzSystemType.FYJQD, "镀锌钢板" },
            { AzSystemType.PYJ, "镀锌钢板" },
            { AzSystemType.PYJQD, "镀锌钢板" },
            { AzSystemType.SNJ, "镀锌钢板" },
            { AzSystemType.SNJQD, "镀锌钢板" },
            { AzSystemType.FFJ, "镀锌钢板" },
            { AzSystemType.FFJQD, "镀锌钢板" },
            { AzSystemType.BFJ, "镀锌钢板" },
            { AzSystemType.BFJQD, "镀锌钢板" },
            { AzSystemType.CFJ, "镀锌钢板" },
            { AzSystemType.CFJQD, "镀锌钢板" },
            { AzSystemType.LNG, "铜管" },
            { AzSystemType.LKSJ, "镀锌钢" },
            { AzSystemType.LKSJQD, "镀锌钢" },
            { AzSystemType.SKSJ, "镀锌钢" },
            { AzSystemType.SKSJQD, "镀锌钢" },
            { AzSystemType.XKSJ, "PVC-U" },
            { AzSystemType.BFZD, "镀锌钢" },
            { AzSystemType.PFZD, "镀锌钢" },
        };

        /// <summary>
        /// 通过构件类型判断为需要智能计算的构件
        /// </summary>
        private readonly static HashSet<AzComponentType> hashFactorComponentType = new HashSet<AzComponentType>
        {
            AzComponentType.配线, AzComponentType.配线配管, AzComponentType.普通配线, 
            AzComponentType.金属软管配线, AzComponentType.避雷网,AzComponentType.接地母线,
        };

        /// <summary>
        /// 合并构件类型集合
        /// </summary>
        private readonly static HashSet<AzComponentType> hashCombineComponentType = new HashSet<AzComponentType>
        {
            AzComponentType.配线配管, AzComponentType.普通配线, AzComponentType.冷媒管,
        };

        /// <summary>
        /// 转换构件类型集合
        /// </summary>
        private readonly static HashSet<AzComponentType> hashConvertComponentType = new HashSet<AzComponentType>
        {
            AzComponentType.支吊架, AzComponentType.刷漆, AzComponentType.保温, AzComponentType.表面积
        };

        /// <summary>
        /// 管道构件组集合
        /// </summary>
        private readonly static HashSet<AzComponentGroup> hashPlumingGroup = new HashSet<AzComponentGroup>
        {
            AzComponentGroup.厨卫设备, AzComponentGroup.采暖设备, AzComponentGroup.消防水卫, AzComponentGroup.给排水点, AzComponentGroup.管道附件
        };

        /// <summary>
        /// 无需管线连接构件类型集合
        /// </summary>
        private readonly static HashSet<AzComponentType> hashNoWithVertGxType = new HashSet<AzComponentType>
        {
            AzComponentType.配线           ,
            AzComponentType.配管           ,
            AzComponentType.桥架           ,
            AzComponentType.普通配线       ,
            AzComponentType.配线配管       ,
            AzComponentType.金属软管       ,
            AzComponentType.金属软管配线       ,
            AzComponentType.避雷网         ,
            AzComponentType.均压环         ,
            AzComponentType.接地母线       ,
            AzComponentType.避雷引下线     ,
            AzComponentType.防雷接地线     ,
            AzComponentType.风管           ,
            AzComponentType.冷媒管         ,
            AzComponentType.风机盘管       ,
            AzComponentType.管道           ,
            AzComponentType.电缆头         ,
            AzComponentType.接线端子  ,
            AzComponentType.等电位连接   ,
            AzComponentType.接地跨接线     ,
            AzComponentType.沟槽连接件       ,
            AzComponentType.管道连接件       ,
            AzComponentType.风管法兰       ,
            AzComponentType.线             ,
            AzComponentType.面             ,
            AzComponentType.体             ,
            AzComponentType.刨沟           ,
        };

        /// <summary>
        /// 专业系统不进行管材计算
        /// </summary>
        private readonly static HashSet<AzComponentType> hashNoResetSystemType = new HashSet<AzComponentType>
        {
            AzComponentType.配线      ,
            AzComponentType.配管      ,
            AzComponentType.桥架      ,
            AzComponentType.金属软管   ,
            AzComponentType.避雷网    ,
            AzComponentType.均压环    ,
            AzComponentType.接地母线   ,
            AzComponentType.避雷引下线 ,
            AzComponentType.防雷接地线 ,
            AzComponentType.风管      ,
            AzComponentType.管道      ,
            AzComponentType.配电箱    ,
            AzComponentType.接线盒    ,
            AzComponentType.电缆头    ,
            AzComponentType.等电位连接 ,
            AzComponentType.接地跨接线 ,
            AzComponentType.沟槽连接件   ,
            AzComponentType.管道连接件   ,
            AzComponentType.线       ,
            AzComponentType.面       ,
            AzComponentType.体       ,
            AzComponentType.刨沟      ,
            AzComponentType.接线端子 ,
            AzComponentType.母线      ,
            AzComponentType.保护接地 ,
            AzComponentType.地热盘管      ,
            AzComponentType.保护层    

        };

        /// <summary>
        /// 管道附件集合
        /// </summary>
        private readonly static HashSet<AzComponentType> hashPipeAttachType = new HashSet<AzComponentType>
        {
            AzComponentType.管道阀门       ,
            AzComponentType.水表       ,
            AzComponentType.水龙头       ,
            AzComponentType.地漏       ,
            AzComponentType.雨水斗 ,
            AzComponentType.清扫口     ,
            AzComponentType.污水井     ,
            AzComponentType.消火栓     ,
            AzComponentType.管道分支器       ,
            AzComponentType.管道配件    ,
            AzComponentType.管道套管      ,
            AzComponentType.管道连接件    ,
            AzComponentType.仪表装置       ,
        };

        /// <summary>
        /// 构件属性名称
        /// </summary>
        private readonly static HashSet<string> hashPropertyName = new HashSet<string>
        {
            "构件名称", "构件类型", "系统类型", "材质", "芯数", "截面面积(㎜²)", "配线类型", 
            "敷设方式", "安装位置", "超高", "公称直径(mm)", "敷设类别", "是否刷漆", "是否吊架", 
            "宽度(mm)", "高度(mm)", "支吊架类型", "配线规格1", "配线根数1", "配线规格2", 
            "配线根数2", "配管规格", "计量单位", "壁厚(mm)", "保温厚度(mm)", "风管类型", 
            "系统类别", "是否保温", "考虑厚度", "带保护层", "气管管径(mm)", "液管管径(mm)", 
            "气管保温厚度(mm)", "液管保温厚度(mm)", "安装方式", "公称外径(mm)", "连接方式",
            "管道类型", "厚度(mm)", "开关模数", "管径(mm)", "套管类别", "类型", 
            "片数(片)", "设备重量(t)", "规格形状", "体积(m³)", "设备重量(kg)", "长度(mm)",
            "阀门类型", "是否扣减", "盘管形式"
        };

        /// <summary>
        /// 钢管特征关键字
        /// </summary>
        private readonly static string[] steelDuctKeywords = new string[] { "JDG", "KBG", "MT", "RC", "SC", "TC", "DG" };

        /// <summary>
        /// 数值型属性名称
        /// </summary>
        private readonly static HashSet<string> hashNumPropertyName = new HashSet<string>
        {
            "芯数", "截面面积(㎜²)", "公称直径(mm)", "宽度(mm)", "高度(mm)", "截面周长(mm)", "配线根数1", "配线根数2", "壁厚(mm)", "保温厚度(mm)",
             "气管管径(mm)", "液管管径(mm)", "气管保温厚度(mm)", "液管保温厚度(mm)", "公称外径(mm)", "厚度(mm)", "半周长(mm)",
             "开关模数", "片数(片)", "设备重量(t)", "体积(m³)", "长度(mm)", "设备重量(kg)","表面积(㎡)","计量单位", "截面面积(㎡)"
        };

        /// <summary>
        /// 布尔属性名称
        /// </summary>
        private readonly static HashSet<string> hashBooleanProperty = new HashSet<string>
        {
            "超高", "是否刷漆", "是否吊架", "是否保温", "考虑厚度", "带保护层","是否扣减"
        };

        /// <summary>
        /// 系统类型专业映射表
        /// </summary>
        private readonly static Dictionary<AzSystemType, KeyValuePair<AzSpecialityCategory, AzSpecialityType>> dicSystemMapping =
            new Dictionary<AzSystemType, KeyValuePair<AzSpecialityCategory, AzSpecialityType>>();

        /// <summary>
        /// 构件类型映射表
        /// </summary>
        private readonly static Dictionary<string, AzComponentType> dicComponentTypeMapping =
            new Dictionary<string, AzComponentType>();

        #region 构件映射数据
        /// <summary>
        /// 构件类型映射表
        /// </summary>
        private readonly static Dictionary<AzComponentType, Tuple<AzComponentGroup, Func<Type>, Func<AzComponent>>> dicComponentDataMapping =
            new Dictionary<AzComponentType, Tuple<AzComponentGroup, Func<Type>, Func<AzComponent>>>
        {
            {AzComponentType.未定义, new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.未定义,null,null) },
            {AzComponentType.配线,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管线,()=>{return typeof(Wiring);},()=>{return new Wiring();})},
            {AzComponentType.配管,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管线,()=>{return typeof(ElectricPipe);},()=>{return new ElectricPipe();})},
            {AzComponentType.桥架,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管线,()=>{return typeof(CableTray);},()=>{return new CableTray();})},
            {AzComponentType.普通配线,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管线,()=>{return typeof(GeneralWiring);},()=>{return new GeneralWiring();})},
            {AzComponentType.配线配管,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管线,()=>{return typeof(WiringPipe);},()=>{return new WiringPipe();})},
            {AzComponentType.金属软管配线,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管线,()=>{return typeof(MetalPipeWiring);},()=>{return new MetalPipeWiring();})},
            {AzComponentType.金属软管,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管线,()=>{return typeof(MetalFlexibleTube);},()=>{return new MetalFlexibleTube();})},
            {AzComponentType.避雷网,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管线,()=>{return typeof(ThunderProtectNetwork);},()=>{return new ThunderProtectNetwork();})},
            {AzComponentType.均压环,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管线,()=>{return typeof(EqualizingRing);},()=>{return new EqualizingRing();})},
            {AzComponentType.接地母线,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管线,()=>{return typeof(GroundStrap);},()=>{return new GroundStrap();})},
            {AzComponentType.避雷引下线,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管线,()=>{return typeof(GroundDownLead);},()=>{return new GroundDownLead();})},
            {AzComponentType.防雷接地线,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管线,()=>{return typeof(ThunderEarthLine);},()=>{return new ThunderEarthLine();})},
            {AzComponentType.风管,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管线,()=>{return typeof(AirDuct);},()=>{return new AirDuct();})},
            {AzComponentType.冷媒管,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管线,()=>{return typeof(AirConditionPipe);},()=>{return new AirConditionPipe();})},
            {AzComponentType.风机盘管,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管线,()=>{return typeof(FanCoil);},()=>{return new FanCoil();})},
            {AzComponentType.管道,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管线,()=>{return typeof(Pipe);},()=>{return new Pipe();})},
            {AzComponentType.开关,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.电气设备,()=>{return typeof(Switch);},()=>{return new Switch();})},
            {AzComponentType.插座,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.电气设备,()=>{return typeof(Socket);},()=>{return new Socket();})},
            {AzComponentType.灯具,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.电气设备,()=>{return typeof(Lamp);},()=>{return new Lamp();})},
            {AzComponentType.配电箱,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.电气设备,()=>{return typeof(DistributionBox);},()=>{return new DistributionBox();})},
            {AzComponentType.设备仪表,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.电气设备,()=>{return typeof(ElectricDevice);},()=>{return new ElectricDevice();})},
            {AzComponentType.套管,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.电气附件,()=>{return typeof(ElectricCasingPipe);},()=>{return new ElectricCasingPipe();})},
            {AzComponentType.接线盒,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.电气附件,()=>{return typeof(JunctionBox);},()=>{return new JunctionBox();})},
            {AzComponentType.电缆头,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.电气附件,()=>{return typeof(CableHead);},()=>{return new CableHead();})},
            {AzComponentType.报警设备,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.消防报警设备,()=>{return typeof(AlarmDevice);},()=>{return new AlarmDevice();})},
            {AzComponentType.控制模块,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.消防报警设备,()=>{return typeof(ControlModule);},()=>{return new ControlModule();})},
            {AzComponentType.避雷针,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.防雷接地设备,()=>{return typeof(LightingRod);},()=>{return new LightingRod();})},
            {AzComponentType.接地极,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.防雷接地设备,()=>{return typeof(EarthElectrode);},()=>{return new EarthElectrode();})},
            {AzComponentType.焊接点,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.防雷接地设备,()=>{return typeof(WeldPoint);},()=>{return new WeldPoint();})},
            {AzComponentType.等电位箱,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.防雷接地设备,()=>{return typeof(EquipotentialBox);},()=>{return new EquipotentialBox();})},
            {AzComponentType.等电位连接,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.防雷接地设备,()=>{return typeof(EquipotentialConnection);},()=>{return new EquipotentialConnection();})},
            {AzComponentType.接地跨接线,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.防雷接地设备,()=>{return typeof(EarthingJumper);},()=>{return new EarthingJumper();})},
            {AzComponentType.避雷网接地测试点,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.防雷接地设备,()=>{return typeof(EarthingTestPoint);},()=>{return new EarthingTestPoint();})},
            {AzComponentType.厨具,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.厨卫设备,()=>{return typeof(KitchenWare);},()=>{return new KitchenWare();})},
            {AzComponentType.小便器,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.厨卫设备,()=>{return typeof(Urinal);},()=>{return new Urinal();})},
            {AzComponentType.大便器,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.厨卫设备,()=>{return typeof(LavatoryPan);},()=>{return new LavatoryPan();})},
            {AzComponentType.盥洗盆,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.厨卫设备,()=>{return typeof(WashBasin);},()=>{return new WashBasin();})},
            {AzComponentType.淋浴器,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.厨卫设备,()=>{return typeof(ShowerHead);},()=>{return new ShowerHead();})},
            {AzComponentType.散热器,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.采暖设备,()=>{return typeof(Radiator);},()=>{return new Radiator();})},
            {AzComponentType.水泵,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.消防水卫,()=>{return typeof(WaterPump);},()=>{return new WaterPump();})},
            {AzComponentType.水箱,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.消防水卫,()=>{return typeof(WaterTank);},()=>{return new WaterTank();})},
            {AzComponentType.灭火器,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.消防水卫,()=>{return typeof(FireExtinguisher);},()=>{return new FireExtinguisher();})},
            {AzComponentType.喷淋头,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.消防水卫,()=>{return typeof(Sprinkler);},()=>{return new Sprinkler();})},
            {AzComponentType.消火栓,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.消防水卫,()=>{return typeof(FireHydrant);},()=>{return new FireHydrant();})},
            {AzComponentType.水表,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.给排水点,()=>{return typeof(WaterMeter);},()=>{return new WaterMeter();})},
            {AzComponentType.地漏,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.给排水点,()=>{return typeof(FloorDrain);},()=>{return new FloorDrain();})},
            {AzComponentType.水龙头,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.给排水点,()=>{return typeof(WaterTap);},()=>{return new WaterTap();})},
            {AzComponentType.清扫口,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.给排水点,()=>{return typeof(Cleanout);},()=>{return new Cleanout();})},
            {AzComponentType.污水井,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.给排水点,()=>{return typeof(SewageWell);},()=>{return new SewageWell();})},
            {AzComponentType.管道阀门,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管道附件,()=>{return typeof(PipeValve);},()=>{return new PipeValve();})},
            {AzComponentType.管道配件,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管道附件,()=>{return typeof(PipeFitting);},()=>{return new PipeFitting();})},
            {AzComponentType.管道套管,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管道附件,()=>{return typeof(PlumbingCasingPipe);},()=>{return new PlumbingCasingPipe();})},
            {AzComponentType.仪表装置,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管道附件,()=>{return typeof(PlumbingDevice);},()=>{return new PlumbingDevice();})},
            {AzComponentType.沟槽连接件,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管道附件,()=>{return typeof(ClampConnector);},()=>{return new ClampConnector();})},
            {AzComponentType.管道连接件,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管道附件,()=>{return typeof(PipeConnector);},()=>{return new PipeConnector();})},
            {AzComponentType.风机,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.通风设备,()=>{return typeof(VentilationFan);},()=>{return new VentilationFan();})},
            {AzComponentType.风口,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.通风设备,()=>{return typeof(AirVent);},()=>{return new AirVent();})},
            {AzComponentType.风帽,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.通风设备,()=>{return typeof(VentilationCap);},()=>{return new VentilationCap();})},
            {AzComponentType.风罩,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.通风设备,()=>{return typeof(VentilationHood);},()=>{return new VentilationHood();})},
            {AzComponentType.静压箱,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.通风设备,()=>{return typeof(PlenumChamber);},()=>{return new PlenumChamber();})},
            {AzComponentType.消声器,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.通风设备,()=>{return typeof(VentilationSilencer);},()=>{return new VentilationSilencer();})},
            {AzComponentType.空调机组,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.通风设备,()=>{return typeof(AirCondtionUnit);},()=>{return new AirCondtionUnit();})},
            {AzComponentType.空调设备,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.通风设备,()=>{return typeof(AirCondtionDevice);},()=>{return new AirCondtionDevice();})},
            {AzComponentType.风管阀门,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.风管附件,()=>{return typeof(AirDuctValve);},()=>{return new AirDuctValve();})},
            {AzComponentType.风管法兰,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.风管附件,()=>{return typeof(AirDuctFlange);},()=>{return new AirDuctFlange();})},
            {AzComponentType.风管软接头,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.风管附件,()=>{return typeof(AirDuctFlexibleConnector);},()=>{return new AirDuctFlexibleConnector();})},
            {AzComponentType.风管连接件,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.风管附件,()=>{return typeof(AirDuctConnector);},()=>{return new AirDuctConnector();})},
            {AzComponentType.点,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.通用构件,()=>{return typeof(AzPointComponent);},()=>{return new AzPointComponent();})},
            {AzComponentType.线,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.通用构件,()=>{return typeof(AzLineComponent);},()=>{return new AzLineComponent();})},
            {AzComponentType.面,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.通用构件,()=>{return typeof(AzAreaComponent);},()=>{return new AzAreaComponent();})},
            {AzComponentType.体,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.通用构件,()=>{return typeof(AzVolumeComponent);},()=>{return new AzVolumeComponent();})},
            {AzComponentType.刨沟,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管线,()=>{return typeof(Groove);},()=>{return new Groove();})},
            {AzComponentType.接线端子,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.电气附件,()=>{return typeof(Terminal);},()=>{return new Terminal();})},
            {AzComponentType.管道分支器,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管道附件,()=>{return typeof(PipeBranch);},()=>{return new PipeBranch();})},
            {AzComponentType.雨水斗,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.给排水点,()=>{return typeof(RoofDrain);},()=>{return new RoofDrain();})},
            {AzComponentType.接线箱,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.消防报警设备,()=>{return typeof(ConnectBox);},()=>{return new ConnectBox();})},
            {AzComponentType.风管堵板,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.风管附件,()=>{return typeof(AirDuctSealBoard);},()=>{return new AirDuctSealBoard();})},
            {AzComponentType.母线,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管线,()=>{return typeof(Busbar);},()=>{return new Busbar();})},
            {AzComponentType.配电柜,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.电气设备,()=>{return typeof(DistributionCabinet);},()=>{return new DistributionCabinet();})},
            {AzComponentType.保护接地,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.防雷接地设备,()=>{return typeof(ProtectiveEarthing);},()=>{return new ProtectiveEarthing();})},
            {AzComponentType.避雷器,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.防雷接地设备,()=>{return typeof(Arrester);},()=>{return new Arrester();})},
            {AzComponentType.浴缸,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.厨卫设备,()=>{return typeof(Bathtub);},()=>{return new Bathtub();})},
            {AzComponentType.电气配件,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.电气附件,()=>{return typeof(ElectricFitting);},()=>{return new ElectricFitting();})},
            {AzComponentType.风管配件,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.风管附件,()=>{return typeof(AirDuctFitting);},()=>{return new AirDuctFitting();})},
            {AzComponentType.地热盘管,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管线,()=>{return typeof(HeatOfTheCoil);},()=>{return new HeatOfTheCoil();})},
            {AzComponentType.保护层,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.换算构件,()=>{return typeof(ProtectiveLayerComponent);},()=>{return new ProtectiveLayerComponent();})},
            {AzComponentType.表面积,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.换算构件,()=>{return typeof(SuperficialAreaComponent);},()=>{return new SuperficialAreaComponent();})},
            {AzComponentType.支吊架,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.换算构件,()=>{return typeof(SupportComponent);},()=>{return new SupportComponent();})},
            {AzComponentType.保温,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.换算构件,()=>{return typeof(InsulationComponent);},()=>{return new InsulationComponent();})},
            {AzComponentType.刷漆,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.换算构件,()=>{return typeof(PaintComponent);},()=>{return new PaintComponent();})},
            {AzComponentType.沟槽,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.管线,()=>{return typeof(Through);},()=>{return new Through();})},
            {AzComponentType.检修口,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.消防水卫,()=>{return typeof(AccessHole);},()=>{return new AccessHole();})},
            {AzComponentType.洞口,new Tuple<AzComponentGroup,Func<Type>,Func<AzComponent>>(AzComponentGroup.消防水卫,()=>{return typeof(OpenHole);},()=>{return new OpenHole();})},
        };
        #endregion
        #endregion

        #region 常量
        /// <summary>
        /// 配管长度倍数
        /// </summary>
        public const double MFTLenghtMultile = 0.5;
        #endregion

        /// <summary>
        /// 解析配线构件的型号获取芯数及截面面积
        /// </summary>
        /// <param name="strWiringModel">配线构件型号字符串</param>
        /// <returns>匹配到返回有效数值,未匹配返回0</returns>
        public static Tuple<string, byte, double> AnalyzeWiringData(string strWiringModel)
        {
            // The combine flag is needed only to satisfy the ref parameter, and its value is not
            // used in this method.
            bool isCombine = false;
            // Splits the text into a model prefix (Key) and a specification part (Value). The
            // prefix is carried unchanged into every returned tuple.
            var wiringModelInfo = GetWiringModelInfo(strWiringModel, ref isCombine);

            // An empty specification, or one accepted by RgxCableModel1, gives 1 core and area 0.
            // No core or area parsing is tried for these.
            if (string.IsNullOrEmpty(wiringModelInfo.Value) || AzRegex.RgxCableModel1.IsMatch(wiringModelInfo.Value))
            {
                return new Tuple<string, byte, double>(wiringModelInfo.Key, 1, 0);
            }
            else if (wiringModelInfo.Value.IsNumeric())
            {
                // A bare number is taken as the cross-sectional area with 1 core, through
                // double.Parse.
                return new Tuple<string, byte, double>(wiringModelInfo.Key, 1, double.Parse(wiringModelInfo.Value));
            }

            // Two-group form: named groups A and C carry core counts, and B and D carry areas.
            Match m = AzRegex.RgxTwoWiringModel1.Match(wiringModelInfo.Value);
            if (m.Success)
            {
                // byte plus byte is computed as int. Convert.ToByte throws OverflowException if
                // the sum is over 255, and byte.Parse throws if either group alone is over 255.
                // Worked case: A=3 and C=2 give 5 cores.
                byte byteCare = Convert.ToByte(byte.Parse(m.Groups["A"].Value) + byte.Parse(m.Groups["C"].Value));
                // Of the two groups, the larger area is kept as the single reported area. Worked
                // case: B=95 and D=50 give 95.
                double doubleCrossSectionalArea = Math.Max(double.Parse(m.Groups["B"].Value), double.Parse(m.Groups["D"].Value));
                return new Tuple<string, byte, double>(wiringModelInfo.Key, byteCare, doubleCrossSectionalArea);
            }

            // Single-group form: group A is the core count and group B is the area, both parsed
            // without a range check beyond what byte.Parse enforces.
            m = AzRegex.RgxSingleWiringModel1.Match(wiringModelInfo.Value);
            if (m.Success)
                return new Tuple<string, byte, double>(wiringModelInfo.Key, byte.Parse(m.Groups["A"].Value), double.Parse(m.Groups["B"].Value));

            // Text that fits none of the forms still returns a tuple, with 1 core and area 0,
            // rather than null.
            return new Tuple<string, byte, double>(wiringModelInfo.Key, 1, 0);
        }



        /// <summary>
        /// 根据构件类型创建构件实例
        /// </summary>
        /// <param name="componentType">构件类型</param>
        /// <returns>构件实例</returns>
        public static AzComponent CreateComponent(AzComponentType componentType)
        {
            // The 未定义 row in the mapping table has null factories, so it must be handled here.
            // Invoking its Item3 would throw a NullReferenceException.
            if (componentType == AzComponentType.未定义) return null;
            Tuple<AzComponentGroup, Func<Type>, Func<AzComponent>> tupleComponentData;
            // Each call runs the stored lambda, which builds a new instance. A type with no row in
            // the table returns null.
            if(dicComponentDataMapping.TryGetValue(componentType,out tupleComponentData)) return tupleComponentData.Item3.Invoke();
            return null;
        }

        /// <summary>
        /// 根据构件类型创建构件实例
        /// </summary>
        /// <param name="componentType">构件类型</param>
        /// <returns>构件实例</returns>
        public static AzComponent CreateComponent(string componentType)
        {
            // Unknown or misspelled names resolve to 未定义, so this overload returns null for them.
            AzComponentType azComponentType = GetComponentType(componentType);
            return CreateComponent(azComponentType);
        }

        /// <summary>
        /// 根据构件属性创建构件
        /// </summary>
        /// <param name="dicProperty">构件属性集</param>
        /// <returns>构件实例</returns>
        public static AzComponent CreateComponent(Dictionary<string, string> dicProperty)
        {
            // The dictionary must contain a "构件类型" entry, or the indexer throws
            // KeyNotFoundException. Its value must also name a mapped type, because a null
            // component would fail on the next call.
            AzComponentType azComponentType = GetComponentType(dicProperty["构件类型"]);
            AzComponent component = CreateComponent(azComponentType);
            // The new component reads its own fields from the same property dictionary. Creating
            // it first means its concrete class controls how the values are applied.
            component.InitComponentProperty(dicProperty);
            return component;
        }

        /// <summary>
        /// 获取构件所属构件组
        /// </summary>
        /// <param name="componentType">构件类型</param>
        /// <returns>构件所属构件组</returns>
        public static AzComponentGroup GetComponentGroupByType(AzComponentType componentType)
        {
            // Uses the indexer, so a type with no row throws KeyNotFoundException. 未定义 has a row
            // and returns group 未定义.
            return dicComponentDataMapping[componentType].Item1;
        }



        /// <summary>
        /// 根据属性类型获取构件属性值类型
        /// </summary>
        /// <param name="propertyType">类型属性</param>
        /// <returns>构件属性值类型</returns>
        public static ComponentPropertyValueType GetComponentPropertyType(Type propertyType)
        {
            // Only exact type matches count: nullable types, decimal and char all fall through to
            // Unknow.
            if (propertyType == typeof(string))
            {
                return ComponentPropertyValueType.String;
            }
            // Covers the common integer and floating-point primitives. Each of them is reported as
            // one Numeric kind, whatever its width or sign.
            if (propertyType == typeof(int) || propertyType == typeof(double) || propertyType == typeof(Int16) || propertyType == typeof(Int64)
                || propertyType == typeof(UInt16) || propertyType == typeof(UInt32) || propertyType == typeof(UInt64) || propertyType == typeof(float)
                || propertyType == typeof(byte) || propertyType == typeof(sbyte))
            {
                return ComponentPropertyValueType.Numeric;
            }
            else if (propertyType == typeof(bool))
            {
                return ComponentPropertyValueType.Boolean;
            }
            else if (propertyType.IsEnum)
            {
                // bool is tested before the enum test, and the enum test comes before the Point3D
                // test. Any enum, not only the project's own, is reported as Enum.
                return ComponentPropertyValueType.Enum;
            }
            else if (propertyType == typeof(Point3D))
            {
                return ComponentPropertyValueType.Point;
            }
            return ComponentPropertyValueType.Unknow;
        }

        /// <summary>
        ///  根据构件类型和属性显示名称获取构件属性值类型和属性具体类型
        /// </summary>
        /// <param name="componentType">构件类型</param>
        /// <param name="displayName">属性显示名称</param>
        /// <param name="propertyType">属性具体类型</param>
        /// <returns>构件属性值类型</returns>
        public static ComponentPropertyValueType GetComponentPropertyType(AzComponentType componentType, string displayName, out Type propertyType)
        {
            // propertyType stays null when no property carries the requested display name.
            propertyType = null;
            // The type factory of 未定义 is null, so this call throws for 未定义 and for any type not in
            // the table.
            Type systemType = GetComponentSystemType(componentType);
            // Type.GetProperties returns the public properties only, so a display name placed on a
            // non-public property is not found.
            PropertyInfo[] aryProperties = systemType.GetProperties();

            foreach (PropertyInfo prop in aryProperties)
            {
                // GetCustomAttributes(false) reads only the attributes declared directly on each
                // property as returned.
                object[] aryDiaplayAttr = prop.GetCustomAttributes(false);
                foreach (var attr in aryDiaplayAttr)
                {
                    DisplayNameAttribute nmeAttr = attr as DisplayNameAttribute;
                    // Matching is an exact, case-sensitive compare against
                    // DisplayNameAttribute.DisplayName; other attribute kinds are skipped.
                    if (nmeAttr == null || nmeAttr.DisplayName != displayName) continue;
                    propertyType = prop.PropertyType;
                    // The first matching property wins, and the search stops there. Its declared
                    // CLR type is sent back through the out parameter, and its kind is classified
                    // by the single-argument overload.
                    return GetComponentPropertyType(prop.PropertyType);
                }
            }
            // Reached when no property has that display name.
            return ComponentPropertyValueType.Unknow;
        }

        /// <summary>
        /// 根据构件类型获取构件属性集名称集合
        /// </summary>
        /// <param name="componentType">构件类型</param>
        /// <returns>构件属性集名称集合</returns>
        public static string[] GetComponentPropertyNames(AzComponentType componentType)
        {
            // Builds a throwaway instance only to read its property set, so each call pays for one
            // construction. For 未定义 CreateComponent returns null, and the next line then throws.
            AzComponent component = CreateComponent(componentType);
            // The names are the keys of whatever GetComponentProperty returns. Other methods here
            // compare them with the bracketed names in expressions.
            var dicPropertyValues = component.GetComponentProperty();
            string[] aryPropertyNames = new string[dicPropertyValues.Count];
            // The keys are copied in the collection's own enumeration order.
            dicPropertyValues.Keys.CopyTo(aryPropertyNames, 0);
            return aryPropertyNames;
        }

        /// <summary>
        /// 根据构件组获取构件类型集合
        /// </summary>
        /// <param name="componentGroup">构件组</param>
        /// <returns>构件类型集合</returns>
        public static AzComponentType[] GetComponentTypes(AzComponentGroup componentGroup)
        {
            // 未定义 acts as "all groups". It returns every key in the table, 未定义 itself included.
            if (componentGroup == AzComponentGroup.未定义) {
                AzComponentType[] aryComponentType = new AzComponentType[dicComponentDataMapping.Count] ;
                dicComponentDataMapping.Keys.CopyTo(aryComponentType,0);
                return aryComponentType;
            }
            List<AzComponentType> lstComponentTypes = new List<AzComponentType>();
            // A linear scan over the whole table. Types come back in the table's enumeration
            // order.
            foreach (var item in dicComponentDataMapping)
            {
                if (item.Value.Item1 == componentGroup)
                {
                    lstComponentTypes.Add(item.Key);
                }
            }
            return lstComponentTypes.ToArray();
        }

        /// <summary>
        /// 根据专业类型获取构件类型集合
        /// </summary>
        /// <param name="specialityCategory">专业类型</param>
        /// <returns>构件类型集合</returns>
        public static AzComponentType[] GetComponentTypes(AzSpecialityCategory specialityCategory, bool getGx = true)
        {
            // The result can hold duplicates. For 通风空调 with getGx set, 风机 comes once from
            // GetGxComponentTypes and again from the 通风设备 group.
            List<AzComponentType> lstAllComopnentTypes = new List<AzComponentType>();
            // When getGx is false, only group-based types are returned, so 管道 is absent for 水暖工程.
            if (getGx)
            {
                lstAllComopnentTypes.AddRange(GetGxComponentTypes(specialityCategory));
            }
            // Each group adds its members in turn. 通用构件 is part of every category's group list, so
            // 点, 线, 面 and 体 are always included.
            var lstComponentGroups = GetComponentGroups(specialityCategory);
            foreach (var item in lstComponentGroups)
            {
                lstAllComopnentTypes.AddRange(GetComponentTypes(item));
            }
            return lstAllComopnentTypes.ToArray();
        }

        /// <summary>
        /// 根据构件名获取构件构件类型
        /// </summary>
        /// <param name="componentType">构件名</param>
        /// <returns>构件类型</returns>
        public static AzComponentType GetComponentType(string componentType)
        {
            // Two lookups on the same key. A name that is not present, such as a display label or
            // a different letter case, gives 未定义.
            if (dicComponentTypeMapping.ContainsKey(componentType)) return dicComponentTypeMapping[componentType];
            return AzComponentType.未定义;
        }

        /// <summary>
        /// 根据系统类型获取相应构件类
        /// </summary>
        /// <param name="componentType">系统类型</param>
        /// <returns>构件类</returns>
        public static Type GetComponentSystemType(AzComponentType componentType)
        {
            // Calls the stored type factory. It throws KeyNotFoundException for an unmapped type,
            // and NullReferenceException for 未定义, whose factory is null.
            return dicComponentDataMapping[componentType].Item2.Invoke();
        }

        /// <summary>
        /// 获取所有构件构件组集合
        /// </summary>
        /// <returns>构件构件组集合</returns>
        public static AzComponentGroup[] GetComponentGroups()
        {
            // Enum.GetNames orders the names by their underlying values, so the array follows that
            // order and includes 未定义.
            string[] aryComponentGroupNames = Enum.GetNames(typeof(AzComponentGroup));
            AzComponentGroup[] arySpecialityTypes = new AzComponentGroup[aryComponentGroupNames.Length];
            for (int i = 0; i < aryComponentGroupNames.Length; i++)
            {
                // Each name is parsed straight back into the matching array slot. Since every name
                // comes from the same enum, each parse succeeds.
                Enum.TryParse(aryComponentGroupNames[i], out arySpecialityTypes[i]);
            }
            return arySpecialityTypes;
        }

        /// <summary>
        /// 根据专业类型获取构件构件组集合
        /// </summary>
        /// <param name="specialityCategory">专业类型</param>
        /// <returns>构件构件组集合</returns>
        public static AzComponentGroup[] GetComponentGroups(AzSpecialityCategory specialityCategory)
        {
            // 管道附件 belongs to both 水暖工程 and 通风空调, and 通用构件 belongs to every case. The groups 管线
            // and 换算构件 are never returned here; line components come from GetGxComponentTypes
            // instead.
            switch (specialityCategory)
            {
                case AzSpecialityCategory.电气工程:
                    return new AzComponentGroup[] { 
                        AzComponentGroup.电气设备,AzComponentGroup.电气附件,AzComponentGroup.消防报警设备,AzComponentGroup.防雷接地设备,AzComponentGroup.通用构件,
                    };
                case AzSpecialityCategory.水暖工程:
                    return new AzComponentGroup[] { 
                        AzComponentGroup.厨卫设备,AzComponentGroup.采暖设备,AzComponentGroup.消防水卫,AzComponentGroup.给排水点, AzComponentGroup.管道附件,
                        AzComponentGroup.通用构件,
                    };
                case AzSpecialityCategory.通风空调:
                    return new AzComponentGroup[] { 
                        AzComponentGroup.通风设备,AzComponentGroup.风管附件, AzComponentGroup.管道附件,AzComponentGroup.通用构件, 
                    };
                // Any other category, 未定义 included, gets only the general-purpose group.
                default:
                    return new AzComponentGroup[] { 
                        AzComponentGroup.通用构件, 
                     };

            }
        }

        /// <summary>
        /// 解析电气配管的敷设方式
        /// </summary>
        /// <param name="layType">电气配管的敷设方式</param>
        /// <returns>敷设位置和敷设类别</returns>
        public static KeyValuePair<LayLocation,LayCategory> AnalyzeElecPipeLay(string layType) 
        {
            LayCategory layCategory = LayCategory.未定义;
            LayLocation layLoction = LayLocation.None;
            // Matching is exact and case-sensitive: "fc" or " FC" fall to default. A null string
            // also reaches default, so the result is (None, 未定义).
            switch (layType)
            {
                case "FC"://地面暗敷
                    layCategory = LayCategory.暗配;
                    layLoction = LayLocation.Floor;
                    break;
                case "FE"://地面明敷
                    layCategory = LayCategory.明配;
                    layLoction = LayLocation.Floor;
                    break;
                case "ACC"://吊顶内暗敷
                case "BC"://沿顶/棚板暗敷
                case "CC"://沿顶棚面暗敷
                case "CLC"://吊顶内暗敷
                    layCategory = LayCategory.暗配;
                    layLoction = LayLocation.Ceiling;
                    break;
                case "ACE"://吊顶内明敷
                case "BE"://沿顶/棚板明敷
                case "CE"://沿顶棚面明敷
                case "SCE"://吊顶内明敷
                case "CLE"://吊顶内明敷
                    layCategory = LayCategory.明配;
                    layLoction = LayLocation.Ceiling;
                    break;
                case "WC":
                    layCategory = LayCategory.暗配;
                    layLoction = LayLocation.Wall;
                    break;
                case "WE"://墙面明敷
                case "WS"://沿墙面/柱面明敷
                    layCategory = LayCategory.明配;
                    layLoction = LayLocation.Wall;
                    break;
                // Unrecognized codes leave both parts at their start values, so callers can spot
                // them by LayLocation.None or LayCategory.未定义.
                default:
                    break;
            }
            return new KeyValuePair<LayLocation, LayCategory>(layLoction,layCategory);
        }

        /// <summary>
        /// 根据专业类型获取管线构件类型集合
        /// </summary>
        /// <param name="specialityCategory">专业类型</param>
        /// <returns>管线构件类型集合</returns>
        public static AzComponentType[] GetGxComponentTypes(AzSpecialityCategory specialityCategory)
        {
            // Each category has a fixed list. 通风空调 includes 风机, which belongs to group 通风设备, and
            // 水暖工程 returns only 管道.
            switch (specialityCategory)
            {
                case AzSpecialityCategory.电气工程:
                    return new AzComponentType[]{AzComponentType.配线,AzComponentType.配管,AzComponentType.桥架,AzComponentType.普通配线,
                        AzComponentType.配线配管,AzComponentType.金属软管, AzComponentType.金属软管配线,AzComponentType.避雷网,AzComponentType.均压环,
                    AzComponentType.接地母线,AzComponentType.避雷引下线,AzComponentType.防雷接地线,AzComponentType.刨沟,};
                case AzSpecialityCategory.水暖工程:
                    return new AzComponentType[]{AzComponentType.管道};
                case AzSpecialityCategory.通风空调:
                    return new AzComponentType[]{AzComponentType.管道,AzComponentType.风管,AzComponentType.冷媒管,AzComponentType.风机};
                default:
                    // Categories with no fixed list get every type in group 管线, such as 母线, 地热盘管
                    // and 沟槽, as well as the electrical line types.
                    return GetComponentTypes(AzComponentGroup.管线);
            }
        }

        /// <summary>
        /// 根据管道计算参数管理器把管道规格转换成公称或者外径
        /// </summary>
        /// <param name="diameterManager">管道计算参数管理器</param>
        /// <param name="material">管道材质</param>
        /// <param name="diameter">管材数值</param>
        /// <param name="isNominalDiameter">是否是转换成公称直径,否则转换为外径</param>
        /// <returns>转换成公称或者外径数值</returns>
        public static double GetPipeDiameterMapping(ICalcParam diameterManager, string material, double diameter, bool isNominalDiameter) 
        {
            // The B manager is tested first and is the only one that uses the material text.
            if (diameterManager is ConduitDiameterManagerB)
            {
                return ((ConduitDiameterManagerB)diameterManager).GetDiameter(material, diameter, isNominalDiameter);
            }
            else if (diameterManager is ConduitDiameterManagerA)
            {
                var myDiameterManager = (ConduitDiameterManagerA)diameterManager;
                // The A manager ignores the material. It chooses the nominal or outside-diameter
                // table by the flag alone.
                return isNominalDiameter ? myDiameterManager.GetNominalDiameter(diameter) : myDiameterManager.GetOutsideDiameter(diameter);
            }
            // Any other manager type, or null, gives 0, since the `is` tests fail for null.
            return 0d;
        }

        /// <summary>
        /// 根据表达式获取该表达式值类型
        /// </summary>
        /// <param name="componentType">业务构件类型</param>
        /// <param name="expression">值表达式</param>
        /// <returns>值类型</returns>
        public static ComponentPropertyValueType GetPropertyExpressionValueType(AzComponentType componentType,string expression)
        {
            // Each match is treated as one bracketed property reference; the brackets are trimmed
            // off below.
            var propertiesMatchs = AzRegex.RgxPropertyFormat.Matches(expression);
            string[] aryPropertyNames = GetComponentPropertyNames(componentType);
            // A single reference is valid whatever its type. Its kind is looked up by display
            // name, so string or boolean properties are returned as such.
            if (propertiesMatchs.Count == 1)
            {
                string propertyName = propertiesMatchs[0].Value.Trim(new char[] { '[', ']' });
                // Trim strips every leading and trailing bracket, so "[宽度(mm)]" becomes "宽度(mm)".
                // The name must then appear in the component's property keys.
                if (!aryPropertyNames.Contains(propertyName)) return ComponentPropertyValueType.Unknow;
                Type propertyType;
                return GetComponentPropertyType(componentType, propertyName, out propertyType);
            }
            else if (propertiesMatchs.Count > 1)
            {
                // With several references, each one must exist, but their individual types are not
                // checked here. The result depends only on the names and the shape of the
                // expression.
                foreach (Match match in propertiesMatchs)
                {
                    string propertyName = match.Value.Trim(new char[] {'[',']' });
                    if(!aryPropertyNames.Contains(propertyName))return ComponentPropertyValueType.Unknow;
                }
                // The whole expression must fit the simple-arithmetic pattern or the Max/Min
                // pattern. If it does, the result is reported as Numeric.
                if ((!AzRegex.RgxSimplePropertyExpression.IsMatch(expression)) && (!AzRegex.RgxMinMaxPropertyExpression.IsMatch(expression)))return ComponentPropertyValueType.Unknow;
                return ComponentPropertyValueType.Numeric;
            }
            return ComponentPropertyValueType.Unknow;
        }

        /// <summary>
        /// 根据系统类型获取专业类型
        /// </summary>
        /// <param name="systemType">系统类型</param>
        /// <returns>专业类型,未定义返回null</returns>
        public static AzSpecialityCategory GetSpecialityCategoryBySystem(AzSystemType systemType) 
        {
            // Looks the key up twice. Unmapped systems give 未定义 rather than throwing.
            if (dicSystemMapping.ContainsKey(systemType))
            {
                return dicSystemMapping[systemType].Key;
            }
            return AzSpecialityCategory.未定义;
        }

        /// <summary>
        /// 根据专业类型获取专业类型
        /// </summary>
        /// <param name="specialityType">专业大类</param>
        /// <returns>专业类型</returns>
        public static AzSpecialityCategory GetSpecialityCategoryByType(AzSpecialityType specialityType)
        {
            // Scans every mapping entry and keeps the category of the last one with a matching
            // speciality type. The constructor ties each speciality type to one category, so any
            // match gives the same answer, for example 强电 gives 电气工程.
            AzSpecialityCategory result = AzSpecialityCategory.未定义;
            HashSet<AzSpecialityType> setSpecialitys = new HashSet<AzSpecialityType>();
            foreach (var item in dicSystemMapping)
            {
                if (item.Value.Value == specialityType)
                {
                    result = item.Value.Key;
                }
            }
            return result;
        }

        /// <summary>
        /// 根据系统类型获取系统默认管材材质
        /// </summary>
        /// <param name="systemType">系统类型</param>
        /// <returns>系统默认管材材质,匹配不到返回空字符串</returns>
        public static string GetSystemPredefineMaterial(AzSystemType systemType) 
        {
            string ductMaterial;
            // Worked case: SJG gives "钢塑管". A system with no row, any electrical system for
            // instance, gives "".
            if (dicSystemMaterial.TryGetValue(systemType, out ductMaterial)) return ductMaterial;
            return "";
        }

        /// <summary>
        /// 根据专业类型获取专业集合
        /// </summary>
        /// <param name="specialityCategory">专业类型</param>
        /// <returns>专业集合</returns>
        public static AzSpecialityType[] GetSpecialitiesByCategory(AzSpecialityCategory specialityCategory)
        {
            // The HashSet removes repeats, since many systems share one speciality type. The order
            // of the returned array is not specified.
            HashSet<AzSpecialityType> setSpecialitys = new HashSet<AzSpecialityType>();
            foreach (var item in dicSystemMapping)
            {
                if (item.Value.Key == specialityCategory)
                {
                    setSpecialitys.Add(item.Value.Value);
                }
            }
            // The array is sized from the set's count, so it holds each distinct speciality
            // exactly once.
            AzSpecialityType[] arySpecialityTypes = new AzSpecialityType[setSpecialitys.Count];
            setSpecialitys.CopyTo(arySpecialityTypes);
            return arySpecialityTypes;
        }

        /// <summary>
        /// 根据专业类型获取相应的系统类型集合
        /// </summary>
        /// <param name="specialityCategory">专业类型</param>
        /// <returns>相应的系统类型集合</returns>
        public static AzSystemType[] GetSystemTypes(AzSpecialityCategory specialityCategory)
        {
            // Returns every system whose category matches. For 未定义 this is only the 未定义 system,
            // added in the constructor.
            List<AzSystemType> lstAzSystemTypes = new List<AzSystemType>();
            foreach (var item in dicSystemMapping)
            {
                if (item.Value.Key == specialityCategory)
                {
                    lstAzSystemTypes.Add(item.Key);
                }
            }
            return lstAzSystemTypes.ToArray();
        }

        /// <summary>
        /// 根据专业大类获取相应的系统类型集合
        /// </summary>
        /// <param name="specialityType">专业大类</param>
        /// <returns>相应的系统类型集合</returns>
        public static AzSystemType[] GetSystemTypes(AzSpecialityType specialityType)
        {
            // Same scan, keyed on the speciality type. Each system appears once, since systems are
            // dictionary keys.
            List<AzSystemType> lstAzSystemTypes = new List<AzSystemType>();
            foreach (var item in dicSystemMapping)
            {
                if (item.Value.Value == specialityType)
                {
                    lstAzSystemTypes.Add(item.Key);
                }
            }
            return lstAzSystemTypes.ToArray();
        }

        /// <summary>
        /// 获取所有专业大类的集合
        /// </summary>
        /// <returns>专业大类集合</returns>
        public static AzSpecialityType[] GetSpecialityTypes() 
        {
            // Distinct speciality types over all systems, including 未定义 from the constructor's
            // first entry.
            HashSet<AzSpecialityType> setSpecialitys = new HashSet<AzSpecialityType>();
            foreach (var item in dicSystemMapping)
            {
                setSpecialitys.Add(item.Value.Value);
            }
            AzSpecialityType[] arySpecialityTypes = new AzSpecialityType[setSpecialitys.Count];
            setSpecialitys.CopyTo(arySpecialityTypes);
            return arySpecialityTypes;
        }

        /// <summary>
        /// 根据专业类型获取相应专业大类集合
        /// </summary>
        /// <param name="specialityCategory">专业类型</param>
        /// <returns>相应的专业大类集合</returns>
        public static AzSpecialityType[] GetSpecialityTypesByCategory(AzSpecialityCategory specialityCategory)
        {
            // Collects the distinct speciality types whose system entries have this category, in
            // the same way as GetSpecialitiesByCategory.
            HashSet<AzSpecialityType> setSpecialitys = new HashSet<AzSpecialityType>();
            foreach (var item in dicSystemMapping)
            {
                if (item.Value.Key == specialityCategory)
                {
                    setSpecialitys.Add(item.Value.Value);
                }
            }
            AzSpecialityType[] arySpecialityTypes = new AzSpecialityType[setSpecialitys.Count];
            setSpecialitys.CopyTo(arySpecialityTypes);
            return arySpecialityTypes;
        }

        /// <summary>
        /// 根据系统类型获取专业类型
        /// </summary>
        /// <param name="systemType">系统类型</param>
        /// <returns>专业类型,未定义返回null</returns>
        public static AzSpecialityType GetSpecialityTypeBySystem(AzSystemType systemType) 
        {
            // Unmapped systems give 未定义 rather than throwing.
            if (dicSystemMapping.ContainsKey(systemType))
            {
                return dicSystemMapping[systemType].Value;
            }
            return AzSpecialityType.未定义;
        }

        /// <summary>
        /// 解析配线型号文字
        /// </summary>
        /// <param name="strWiringModel">配线型号文字</param>
        /// <param name="isCombine">使用合并构件线制</param>
        /// <returns>健值对：型号前缀-对应规格 或者 配线型号-空字符串</returns>
        public static KeyValuePair<string, string> GetWiringModelInfo(string strWiringModel, ref bool isCombine)
        {
            // Reset on every call, so the flag is true only when the last pattern below is the one
            // that matched.
            isCombine = false;
            // The first pattern rebuilds the specification as B*(C*D). Worked case: groups 4, 3
            // and 2.5 give "4*(3*2.5)", with group A as the prefix.
            Match m = AzRegex.RgxCableModel2.Match(strWiringModel);
            if (m.Success)
            {
                return new KeyValuePair<string, string>(m.Groups["A"].Value, m.Groups["B"].Value + "*(" + m.Groups["C"].Value + "*" + m.Groups["D"].Value + ")");
            }

            // Tried in order; the first pattern that succeeds wins. This one needs a
            // "number-number" ending after a prefix whose last character is not a digit, dot or
            // dash. Worked case: "BV-2.5-4" gives ("BV", "2.5-4").
            m = Regex.Match(strWiringModel, @"(?<A>\S+[^\s\d\.-])[-\s]?(?<B>\d+(\.\d+)?-\d+(\.\d+)?)$");
            if (!m.Success)
            {
                // Two core×area terms joined by "+", after a separator. Worked case:
                // "YJV-3x95+2x50" gives ("YJV", "3x95+2x50").
                m = Regex.Match(strWiringModel, @"(?<A>\S+)[-—\s](?<B>\d+[^\d\.]\d+(\.\d+)?\+\d+[^\d\.]\d+(\.\d+)?)$");
            }
            if (!m.Success)
            {
                // A two-part prefix split by a dash, em dash or space, then one core×area term.
                // Worked case: "ZR-BV-3x2.5" gives ("ZR-BV", "3x2.5").
                m = Regex.Match(strWiringModel,@"(?<A>[^-—\s]+[-—\s][^-—\s]+)[-\s]?(?<B>\d+[^\d\.]\d+(\.\d+)?)$");
            }
            if (!m.Success)
            {
                // A one-part prefix with an optional separator before one core×area term. Worked
                // case: "BV-3x2.5" gives ("BV", "3x2.5"), because the previous pattern cannot fit
                // a second prefix part there.
                m = Regex.Match(strWiringModel, @"(?<A>[^-—\s]+)[-—\s]?(?<B>\d+[^\d\.]\d+(\.\d+)?)$");
            }
            if (!m.Success)
            {
                // A bare number after the prefix. Worked case: "BV-2.5" gives ("BV", "2.5"). Only
                // this pattern sets isCombine to true.
                m = Regex.Match(strWiringModel, @"(?<A>\S+[^\s\d\.-])[-\s]?(?<B>\d+(\.\d+)?)$");
                isCombine = m.Success;
            }
            // Key is the prefix and Value is the specification text, each taken from the named
            // groups A and B.
            if (m.Success) return new KeyValuePair<string, string>(m.Groups["A"].Value, m.Groups["B"].Value);
            // With no match, the whole input becomes the key and the specification is "".
            // AnalyzeWiringData treats an empty specification as 1 core and area 0.
            return new KeyValuePair<string, string>(strWiringModel, "");
        }

        /// <summary>
        /// 是否是合并构件
        /// </summary>
        /// <param name="componentType">构件类型</param>
        /// <returns>是或否</returns>
        public static bool IsCombineComponent(AzComponentType componentType) 
        {
            // Only 配线配管, 普通配线 and 冷媒管 count as combined types.
            return hashCombineComponentType.Contains(componentType);
        }

        /// <summary>
        /// 字符串是否是构件属性名称
        /// </summary>
        /// <param name="propertyName">属性名称</param>
        /// <returns>是或否</returns>
        public static bool IsComponentPropertyName(string propertyName)
        {
            return hashPropertyName.Contains(propertyName);
        }

        /// <summary>
        /// 是否是转换构件类型
        /// </summary>
        /// <param name="componentType">构件类型</param>
        /// <returns>是或否</returns>
        public static bool IsConvertComponent(AzComponentType componentType)
        {
            return hashConvertComponentType.Contains(componentType);
        }

        /// <summary>
        /// 根据如构件类型和属性名称判断是否是显示属性
        /// </summary>
        /// <param name="componentType">构件类型</param>
        /// <param name="propertyName">属性名称</param>
        /// <returns>是或否</returns>
        public static bool IsDisplayProperty(AzComponentType componentType, string propertyName) 
        {
            // Delegates to the per-type configuration returned by BaseConfig, so the answer
            // depends on that configuration and not on the tables here.
            return BaseConfig.GetComponentConfig(componentType).IsDisplayProperty(propertyName);
        }

        /// <summary>
        /// 通过构件类型判断是不是需要智能计算的构件
        /// </summary>
        /// <param name="componentType">构件类型</param>
        /// <returns>是或否</returns>
        public static bool IsNeedFactorComponent(AzComponentType componentType)
        {
            return hashFactorComponentType.Contains(componentType);
        }

        /// <summary>
        /// 是否是无需管线连接构件类型
        /// </summary>
        /// <param name="componentType">构件类型</param>
        /// <returns>是或否</returns>
        public static bool IsNoWithVertGxComponent(AzComponentType componentType) 
        {
            return hashNoWithVertGxType.Contains(componentType);
        }

        /// <summary>
        /// 判断是不是钢管材质
        /// </summary>
        /// <param name="ductMaterial">钢管材质字符串</param>
        /// <returns>是或否</returns>
        public static bool IsSteelDuct(string ductMaterial)
        {
            // An ordinal, case-sensitive substring test. Worked cases: "SC20" is true through
            // "SC", "JDG25" is true through "JDG", and "PVC20" is false.
            foreach (var item in steelDuctKeywords)
            {
                if (ductMaterial.Contains(item))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// 不进行管材计算系统类型
        /// </summary>
        /// <param name="componentType">构件类型</param>
        /// <returns>是或否</returns>
        public static bool IsNoResetSystemComponent(AzComponentType componentType)
        {
            return hashNoResetSystemType.Contains(componentType);
        }

        /// <summary>
        /// 是否是数值型属性名称
        /// </summary>
        /// <param name="propertyName">属性名称</param>
        /// <returns>是或否</returns>
        public static bool IsNumericalProperty(string propertyName) 
        {
            return hashNumPropertyName.Contains(propertyName);
        }

        /// <summary>
        ///  是否是布尔型属性名称
        /// </summary>
        /// <param name="propertyName">属性名称</param>
        /// <returns>是或否</returns>
        public static bool IsBooleanProperty(string propertyName)
        {
            return hashBooleanProperty.Contains(propertyName);
        }

        /// <summary>
        /// 是否是管道附件集合
        /// </summary>
        /// <param name="componentType">构件类型</param>
        /// <returns>是或否</returns>
        public static bool IsPipeAttachComponent(AzComponentType componentType)
        {
            return hashPipeAttachType.Contains(componentType);
        }

        /// <summary>
        /// 构件构件组是否是管道构件组
        /// </summary>
        /// <param name="componentGroup">构件构件组</param>
        /// <returns>是或否</returns>
        public static bool IsPlumbingGroup(AzComponentGroup componentGroup)
        {
            return hashPlumingGroup.Contains(componentGroup);
        }

        /// <summary>
        /// 构件类型是否是点构件
        /// </summary>
        /// <param name="componentType">构件类型</param>
        /// <returns>是或否</returns>
        public static bool IsPointComponent(AzComponentType componentType)
        {
            // Throws KeyNotFoundException for types with no row. Anything in group 管线 counts as
            // not a point.
            if (GetComponentGroupByType(componentType) == AzComponentGroup.管线) return false;
            // Outside 管线, only the general 线, 面 and 体 are excluded.
            switch (componentType)
            {
                case AzComponentType.线:
                case AzComponentType.体:
                case AzComponentType.面:
                    return false;
                default:
                    // Every other type counts as a point, including 未定义 and the converted types
                    // such as 刷漆 and 保温.
                    return true;
            }
        }

        /// <summary>
        /// 设置构件属性值
        /// </summary>
        /// <param name="component">构件</param>
        /// <param name="propertyName">属性字段名称</param>
        /// <param name="propertyValue">属性值</param>
        /// <returns>是否设置成功</returns>
        public static bool SetComponentProperty(AzComponent component,string propertyName,object propertyValue)
        {
            Type componentType = component.GetType();
            // Looks up the public property by its code name, case-sensitive, not by its display
            // name. An unknown name returns false without changing anything.
            PropertyInfo dliaProperty = componentType.GetProperty(propertyName);
            if (dliaProperty == null) {
                return false;
            }
            // Reflection does not convert values: a boxed double given to an int property, or a
            // property with no setter, makes SetValue throw rather than return false.
            dliaProperty.SetValue(component, propertyValue,null);
            // Success means the value read back equals the value given under object.Equals, so
            // boxed numbers are compared by value. A setter that alters or rejects the value makes
            // this false even though the write ran.
            return object.Equals(dliaProperty.GetValue(component, null), propertyValue);
        }

        /// <summary>
        /// 验证安装高度公式是否通过
        /// </summary>
        /// <param name="formula">安装高度公式,关键字（H）</param>
        /// <returns>通过或不通过</returns>
        public static bool ValidateInstalHeightlFormula(string formula) 
        {
            double doubleTry = 0d;
            // A plain number, parsed with the current culture, or exactly "H" passes at once.
            // "3+0.5" fails, because it is neither a number nor contains H.
            if (double.TryParse(formula,out doubleTry) || formula == "H") 
            {
                return true;
            }
            // Two or more H in a row, such as "HH+1", are rejected before any evaluation.
            if (Regex.IsMatch(formula, "H{2,}"))
            {
                return false;
            }
            if (formula.Contains("H"))
            {
                // Each H is replaced with 3 and the text is evaluated. Worked case: "H+0.5"
                // becomes "3+0.5", and the result is whether CalcSimpleStrValue1 accepts it.
                return (formula.Replace("H", "3")).CalcSimpleStrValue1(ref doubleTry);
            }
            // Any text that is not a number and has no H fails.
            return false;
        }

        /// <summary>
        /// 验证构件属性表达式是否可用
        /// </summary>
        /// <param name="componentType">业务构件类型</param>
        /// <param name="expression">表达式</param>
        /// <returns></returns>
        public static bool ValidatePropertyExpression(AzComponentType componentType, string expression,out string errMsg) 
        {
            // errMsg starts empty. The method's result is simply whether errMsg is still empty at
            // the end.
            errMsg = "";
            var propertiesMatchs = AzRegex.RgxPropertyFormat.Matches(expression);
            // Needs a type that CreateComponent can build; for 未定义 the null component makes this
            // call throw.
            string[] aryPropertyNames = ComponentMethod.GetComponentPropertyNames(componentType);
            if (propertiesMatchs.Count > 0)
            {
                foreach (Match match in propertiesMatchs)
                {
                    var propertyName = match.Value.Trim(new char[] { '[', ']' });
                    // "专业类型" is accepted for any component type, even though it is not among the
                    // component's property keys.
                    if (!aryPropertyNames.Contains(propertyName) && propertyName != "专业类型")
                    {
                        // A section perimeter or area that is not a stored property is accepted if
                        // the component class can compute it through the interface. Each check
                        // builds a new instance just to test it.
                        if (propertyName == "截面周长(mm)" && CreateComponent(componentType) is IGetSectionPerimeter) 
                        {
                            continue;
                        }
                        if (propertyName == "截面面积(㎜²)" && CreateComponent(componentType) is IGetSectionArea)
                        {
                            continue;
                        }
                        errMsg = $"构件类型“{componentType}”不存在“{propertyName}”属性！";
                        break;
                    }
                    // With more than one reference, each one must be in the numeric name set. This
                    // also rejects "专业类型" when it is combined with other references.
                    if (propertiesMatchs.Count > 1 && (!IsNumericalProperty(propertyName)))
                    {
                        errMsg = $"表达式“{expression}”中的属性“{propertyName}”为非数值型属性，无法进行数值运算！";
                        break;
                    }
                }

                // The first error stops the loop. Max/Min expressions skip the arithmetic test
                // because their own pattern already checked them.
                if (string.IsNullOrEmpty(errMsg) && (!AzRegex.RgxMinMaxPropertyExpression.IsMatch(expression)))
                {
                    // A single reference with no operator, such as "[宽度(mm)]", is valid without
                    // evaluation. Arithmetic or several references must still be evaluated below.
                    if (propertiesMatchs.Count > 1 || expression.IndexOf('+') >= 0 || expression.Contains("*") || expression.IndexOf('-') >= 0
                        || expression.Contains("/"))
                    {
                        double doubleTemp = 0;
                        // Every reference is replaced with 1, so "[宽度(mm)]+[高度(mm)]" is evaluated
                        // as "1+1". This checks the syntax without reading any real property
                        // values.
                        string expressionTemp = AzRegex.RgxPropertyFormat.Replace(expression, "1");
                        if (!expressionTemp.CalcSimpleStrValue1(ref doubleTemp)) errMsg = $"表达式“{expression}”有误，表达式仅支持类似“[宽度(mm)]+[高度(mm)]”这样简单的四则运算或“[Max|Min]([宽度(mm)],[高度(mm)])”类型的表达式，属性名称需用中括号包围，类似“[宽度(mm)]”！";
                    }
                }
            }
            else {
                // An empty expression, or one with no bracketed name, always fails with this
                // message.
                errMsg = $"表达式“{expression}”不包含任何构件属性！" ;
            }
            // true means no rule above set a message.
            return errMsg.Length == 0;
        }
    }
}
