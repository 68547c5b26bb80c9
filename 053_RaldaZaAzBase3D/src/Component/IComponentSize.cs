namespace RaldaZa.AzBase3D.Component
{
    /// <summary>宽度（mm）</summary>
    public interface IWidthUShort
    {
        ushort Width { get; }
    }

    /// <summary>高度（mm）</summary>
    public interface IHeightUShort
    {
        ushort Height { get; }
    }

    /// <summary>直径（mm）</summary>
    public interface IDiameterUShort
    {
        ushort Diameter { get; }
    }

    /// <summary>直径（mm）</summary>
    public interface IDiameterDouble
    {
        double Diameter { get; }
    }

    /// <summary>风管截面尺寸：矩形截面的宽、高或圆形截面的直径</summary>
    public interface IAirDuctSize : IWidthUShort, IHeightUShort, IDiameterUShort
    {
    }

    /// <summary>截面周长</summary>
    public interface IGetSectionPerimeter
    {
        double GetSectionPerimeter();
    }

    /// <summary>截面面积</summary>
    public interface IGetSectionArea
    {
        double GetSectionArea();
    }

    /// <summary>长度范围</summary>
    public interface ILengthRange
    {
        string LengthRange { get; }
    }
}
