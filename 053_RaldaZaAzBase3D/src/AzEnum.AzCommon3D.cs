// Enums that 007 RaldaZaAzCommon3D and 061 name in this namespace and the first commit lacks; written from those
// callers (members as they name them).
namespace RaldaZa.AzBase3D
{
    /// <summary>报表数据的类型：刷新或变化的是哪一类报表数据。</summary>
    public enum ReportDataType : byte
    {
        /// <summary>所有数据</summary>
        All,
        /// <summary>实物量</summary>
        Physical,
        /// <summary>汇总量</summary>
        Sum,
        /// <summary>清单定额</summary>
        Bill
    }
}
