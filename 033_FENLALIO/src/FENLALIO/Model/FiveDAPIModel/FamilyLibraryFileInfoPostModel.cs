using System;

namespace FENLALIO.Model.FiveDAPIModel
{
    /// <summary>
    /// Request body for uploading a component library file. ID and CategoryID are non-nullable
    /// Guids, so they are sent as Guid.Empty when not set. Organization_ID is a string here rather
    /// than a Guid. Both file paths are relative paths.
    /// </summary>
    public class FamilyLibraryFileInfoPostModel
    {
        /// <summary>
        /// ID
        /// </summary>
        public Guid ID { get; set; }

        ///<summary>
        /// 组织ID
        /// </summary>
        public string Organization_ID { get; set; }

        ///<summary>
        /// 文件名称
        /// </summary>
        public string Name { get; set; }

        ///<summary>
        /// 族库类型/族大类ID
        /// </summary>
        public Guid CategoryID { get; set; }

        ///<summary>
        /// 尺寸标注
        /// </summary>
        public string DimensionMarking { get; set; }

        ///<summary>
        /// 材质
        /// </summary>
        public string Material { get; set; }

        ///<summary>
        /// 定位数据
        /// </summary>
        public string IdentifyingData { get; set; }

        ///<summary>
        /// 其他
        /// </summary>
        public string Other { get; set; }

        ///<summary>
        /// Revit版本
        /// </summary>
        public string RevitVersion { get; set; }

        ///<summary>
        /// 附件文件相对路径
        /// </summary>
        public string AnnexFilePath { get; set; }

        ///<summary>
        /// 附件二进制类型预览图相对路径
        /// </summary>
        public string PictureAnnexFilePath { get; set; }
    }
}
