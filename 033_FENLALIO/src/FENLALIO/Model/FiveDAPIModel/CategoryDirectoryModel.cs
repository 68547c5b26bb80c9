using System;
using System.Collections.Generic;

namespace FENLALIO.Model.FiveDAPIModel
{
    /// <summary>
    /// 類別目錄 API Model
    /// </summary>
    public class CategoryDirectoryModel
    {
        /// <summary>
        /// 狀態碼
        /// </summary>
        public int Status { get; set; }
        /// <summary>
        /// Log Id
        /// </summary>
        public string LogId { get; set; }
        /// <summary>
        /// 訊息
        /// </summary>
        public string Message { get; set; }
        /// <summary>
        /// 伺服器時間
        /// </summary>
        public DateTime ServerTime { get; set; }
        /// <summary>
        /// 回傳資料
        /// </summary>
        public CategoryDirectoryData Data { get; set; }
    }
    /// <summary>
    /// 回傳資料
    /// </summary>
    public class CategoryDirectoryData
    {
        /// <summary>
        /// 資料陣列
        /// </summary>
        public List<CategoryDirectoryInfo> List { get; set; }
        /// <summary>
        /// 共有幾筆資料
        /// </summary>
        public int Count { get; set; }
    }
    /// <summary>
    /// 類別目錄
    /// </summary>
    public class CategoryDirectoryInfo
    {
        /// <summary>
        /// 主KEY
        /// </summary>
        public Guid? ID { get; set; }
        /// <summary>
        /// 機構ID
        /// </summary>
        public string Organization_ID { get; set; }
        /// <summary>
        /// 目錄名稱
        /// </summary>
        public string Name { get; set; }
        /// <summary>
        /// 父節點ID
        /// </summary>
        public Guid? ParentID { get; set; }
        /// <summary>
        /// 底下目錄陣列
        /// </summary>
        public List<CategoryDirectoryInfo> Childrens { get; set; }
        /// <summary>
        /// 呈現順序
        /// </summary>
        public int Sort { get; set; }
        /// <summary>
        /// 建立人
        /// </summary>
        public String CreatedUserName { get; set; }
        /// <summary>
        /// 建立人ID
        /// </summary>
        public String CreatedUserID { get; set; }
        /// <summary>
        /// 建立時間
        /// </summary>
        public DateTime CreatedTime { get; set; }
        /// <summary>
        /// 修改人ID
        /// </summary>
        public String UpdatedUserID { get; set; }
        /// <summary>
        /// 修改人
        /// </summary>
        public String UpdatedUserName { get; set; }
        /// <summary>
        /// 最近修改時間
        /// </summary>
        public DateTime UpdatedTime { get; set; }
        /// <summary>
        /// 顯示文字:為呈現TreeView的文字
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            // Returns Name unchanged, so a node with a null Name yields null and a tree view that
            // calls ToString for its text shows no label for it. Two folders with the same Name
            // look identical in the tree, so tell them apart by ID rather than by this text.
            // Changing this return changes every place that shows a folder by its string form, not
            // just the tree view.
            return Name;
        }
    }
}
