namespace RaldaZa.AzBase3D.Component
{
    // Component classes that ComponentMethod's type table creates and that AllComponent.cs lacks.

    /// <summary>
    /// 灯具构件类
    /// </summary>
    public class Lamp : PointComponent
    {
        public Lamp()
            : base(AzComponentType.灯具)
        {
            base.Name = "灯具";
            base.SystemType = AzSystemType.照明插座;
        }
    }

    /// <summary>
    /// 接线盒构件类
    /// </summary>
    public class JunctionBox : PointComponent
    {
        public JunctionBox()
            : base(AzComponentType.接线盒)
        {
            base.Name = "接线盒";
            base.SystemType = AzSystemType.照明插座;
        }
    }

    /// <summary>
    /// 报警设备构件类
    /// </summary>
    public class AlarmDevice : PointComponent
    {
        public AlarmDevice()
            : base(AzComponentType.报警设备)
        {
            base.Name = "报警设备";
            base.SystemType = AzSystemType.消防报警;
        }
    }

    /// <summary>
    /// 避雷针构件类
    /// </summary>
    public class LightingRod : PointComponent
    {
        public LightingRod()
            : base(AzComponentType.避雷针)
        {
            base.Name = "避雷针";
            base.SystemType = AzSystemType.防雷接地;
        }
    }

    /// <summary>
    /// 风帽构件类
    /// </summary>
    public class VentilationCap : AirDuctSizeBaseComponent
    {
        public VentilationCap()
            : base(AzComponentType.风帽)
        {
            this.Name = "风帽 500×500";
            this.SystemType = AzSystemType.排风;
            this.SetWidth(500);
            this.SetHeight(500);
            this.SetDiameter(0);
        }
    }

    /// <summary>
    /// 消声器构件类
    /// </summary>
    public class VentilationSilencer : AirDuctSizeBaseComponent
    {
        public VentilationSilencer()
            : base(AzComponentType.消声器)
        {
            this.Name = "消声器 500×500";
            this.SystemType = AzSystemType.送风;
            this.SetWidth(500);
            this.SetHeight(500);
            this.SetDiameter(0);
        }
    }
}
