/*
 * Holds one detection result: a required category label and a non-negative score, both fixed at
 * construction. The bounding-box coordinates can be set freely afterwards. ToString writes only
 * category and score, as "cat,0.9".
 */
using System;
using System.ComponentModel;
namespace RaldaZa.NetExtension.DataEx
{
    /// <summary>
    /// 图片检测数据
    /// </summary>
    public class ImageDetectData
    {
        /// <summary>
        /// 数据格式：image_id,category,score,xmin,ymin,xmax,ymax
        /// </summary>
        /// <param name="category">类别</param>
        /// <param name="score">得分</param>
        public ImageDetectData(string category, double score)
        {
            // Blank or whitespace-only categories are rejected; an accepted category is stored
            // trimmed.
            if (string.IsNullOrWhiteSpace(category))
                throw new Exception("构造函数参数“category”不能为空！");
            if (score < 0)
                throw new Exception("构造函数参数“score”不能小于0！");

            _score = score;
            _category = category.Trim();
        }

        readonly string _category = "";
        readonly double _score = 0.0;

        /// <summary>
        /// 类别
        /// </summary>
        public string Category { get { return _category; } }
        /// <summary>
        /// 得分
        /// </summary>
        public double Score { get { return _score; } }

        /// <summary>
        /// The box edges are not checked against each other or against the score.
        /// </summary>
        public double XMin { get; set; }
        public double YMin { get; set; }
        public double XMax { get; set; }
        public double YMax { get; set; }

        public override string ToString()
        {
            return _category + "," + _score.ToString();
        }
    }
}
