/*
 * Image helpers for System.Drawing bitmaps. Two methods rewrite a bitmap in place, pixel by pixel,
 * through GetPixel and SetPixel. An average-hash path shrinks a copy with Resize, turns it into a
 * string of 0 and 1 characters, and compares two such strings. Every grey value here uses the same
 * weighting, 0.3R + 0.59G + 0.11B, so results stay within 0..255 and the three grey-based methods
 * agree with one another. The hash comparison relies on CalcAverageHash returning strings of the
 * same length and bit order for any input image.
 */
using System;
using System.Drawing;
using System.Text;

namespace RaldaZa.NetExtension
{
    /// <summary>
    /// 位图操作
    /// </summary>
    public static class BitmapOperate
    {
        /// <summary>
        /// 图片二值化
        /// </summary>
        /// <param name="bmSource">原始位图</param>
        /// <param name="greyThreshold">灰度阀值</param>
        public static void Binarization(Bitmap bmSource, int greyThreshold)
        {
            int greyValue = 0;
            // The outer index walks columns and is passed as the x argument of GetPixel and
            // SetPixel, while the inner index walks rows, so every pixel is visited once.
            for (int y = 0; y < bmSource.Width; y++)
            {
                for (int x = 0; x < bmSource.Height; x++)
                {
                    Color originalColor = bmSource.GetPixel(y, x);
                    // Convert.ToInt32 rounds a .5 result to even: R=200, G=100, B=50 gives 124.5,
                    // which becomes 124.
                    greyValue = Convert.ToInt32(originalColor.R * 0.3 + originalColor.G * 0.59 + originalColor.B * 0.11);

                    // Only values strictly above the threshold turn white, and a pixel equal to
                    // the threshold turns black; either way the new colour is opaque, whatever the
                    // old alpha was.
                    if (greyValue > greyThreshold)
                        bmSource.SetPixel(y, x, Color.FromArgb(255, 255, 255));
                    else
                        bmSource.SetPixel(y, x, Color.FromArgb(0, 0, 0));
                }
            }
        }

        /// <summary>
        /// 使用 aHash 算法，计算相似度. aHash 算法对平移操作很敏感；pHash 算法基本上添加噪声或者亮度变化再或者相当的改变，变化不大。dHash 对图像的亮度变化或者说是改变还是有点影响不过没有添加噪声的影响厉害。
        /// </summary>
        /// <param name="bitmap1"></param>
        /// <param name="bitmap2"></param>
        /// <returns></returns>
        public static double CalcSimilarityByAHash(Bitmap bitmap1, Bitmap bitmap2)
        {
            string hash1 = CalcAverageHash(bitmap1);
            string hash2 = CalcAverageHash(bitmap2);

            double number = 0;
            for (int i = 0; i < hash1.Length; i++)
            {
                // Both hashes come from CalcAverageHash with the same fixed size, so indexing
                // hash2 by the length of hash1 stays in range.
                if (hash1[i] != hash2[i])
                {
                    number++;
                }
            }
            // This is the fraction of matching positions: with 256 characters and 16 differing,
            // (256 - 16) / 256 = 0.9375, and identical hashes give 1.
            return (hash1.Length - number) / hash1.Length;
        }

        /// <summary>
        /// 计算感知哈希算法。均值哈希法流程如下:
        ///1。缩小尺寸:将图片缩小到8x8的尺寸，总共64个像素。这一步的作用是去除图片的细节，只保留结构、明暗等基本信息，摒弃不同尺寸、比例带来的图片差异；
        ///2。简化色彩:将缩小后的图片，转化为64级灰度。也就是说,所有像素点总共只有64种颜色；
        ///3。计算平均值:计算所有64个像素的灰度平均值；
        ///4。比较像素的灰度:将每个像素的灰度，与平均值进行比较。大于或等于平均值，记为1；小于平均值，记为0；
        ///5。计算哈希值:将上一步的比较结果，组合在一起，就构成了一个64位的整数，这就是这张图片的指纹。组合的次序并不重要，只要保证所有图片都采用同样次序就行了。
        ///如果图像的比较接近，那么使用比较均值的方法，基本可以比较接近的图像所计算生成的特征码是比较接近。
        /// </summary>
        /// <param name="bitmap"></param>
        /// <returns></returns>
        public static string CalcAverageHash(Bitmap bitmap)
        {
            int sum = 0;

            // The grid is 16 by 16, so the hash has 256 characters.
            int size = 16;
            int[,] pixel = new int[size, size];

            // The whole source is scaled into the grid, so images of any size or aspect ratio
            // yield the same number of samples.
            Bitmap image = Resize(bitmap, size, size);


            for (int i = 0; i < size; i++)
            {
                for (int j = 0; j < size; j++)
                {
                    Color originalColor = image.GetPixel(i, j);
                    pixel[i, j] = Convert.ToInt32(originalColor.R * 0.3 + originalColor.G * 0.59 + originalColor.B * 0.11);
                    sum += pixel[i, j];
                }
            }

            // Math.Pow returns a double, so the division is floating point: a sum of 32768 gives
            // an average of 128.0.
            double avg = Convert.ToDouble(sum / Math.Pow(size, 2.0));

            StringBuilder hashCode = new StringBuilder();
            // A foreach over a two-dimensional array advances the last index fastest, so the
            // characters run down each image column in turn; comparing hashes depends on this
            // order staying the same for both images.
            foreach (int pix in pixel)
            {
                // A pixel exactly equal to the average counts as 1.
                hashCode.Append(pix >= avg ? "1" : "0");
            }

            return hashCode.ToString();
        }

        /// <summary>
        /// 把图像转成灰度图
        /// </summary>
        /// <param name="bmSource">原始位图</param>
        public static void ConvertToGreySacle(Bitmap bmSource)
        {
            int greyValue = 0;
            for (int i = 0; i < bmSource.Width; i++)
            {
                for (int j = 0; j < bmSource.Height; j++)
                {
                    Color originalColor = bmSource.GetPixel(i, j);
                    greyValue = Convert.ToInt32(originalColor.R * 0.3 + originalColor.G * 0.59 + originalColor.B * 0.11);
                    // Color.FromArgb with three arguments sets alpha to 255, so transparent pixels
                    // become opaque grey.
                    bmSource.SetPixel(i, j, Color.FromArgb(greyValue, greyValue, greyValue));
                }
            }
        }

        /// <summary>
        /// 位图大小修改
        /// </summary>
        /// <param name="bmSource">原始位图</param>
        /// <param name="width">目标宽</param>
        /// <param name="height">目标高</param>
        /// <returns></returns>
        public static Bitmap Resize(Bitmap bmSource, int width, int height)
        {
            Bitmap bmDest = new Bitmap(width, height);

            Graphics g = Graphics.FromImage(bmDest);

            // DrawImage stretches the full source rectangle onto the full destination rectangle,
            // so the aspect ratio is not kept and the source bitmap is left unchanged.
            g.DrawImage(
                bmSource,
                new Rectangle(0, 0, width, height),
                new Rectangle(0, 0, bmSource.Width, bmSource.Height),
                GraphicsUnit.Pixel);

            return bmDest;
        }


    }


}
