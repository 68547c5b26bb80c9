/*
 * Fits the drawing onto a PDF page inside a margin and centres it there. Page size and margin are
 * in millimetres, because CenterRect converts them with MMPerPDFUnit. GetExportRect first fills
 * either the page width or the page height, chosen from the aspect ratio of the extents. It then
 * checks that the other side still fits and refits to that side if it does not. Every fit goes
 * through ComputeRectForSize, which rewrites XSize and reuses the base calculation, so
 * GetExportRect changes XSize and XScale as a side effect.
 */
using System;

namespace CADImport.Export
{
    public class PDFExportSettings : ExportSettings
    {
        public const double MMPerInch = 25.4;
        public const double MMPerPDFUnit = 0.35277777777777775;
        protected CAD2DPoint pageSize;
        protected CAD2DPoint defaultPageSize = new CAD2DPoint(210.0, 297.0);
        protected PDFPrecision precisionLevel = PDFPrecision.Half;
        /// <summary>
        /// Output coordinates are PDF units divided by Quality. The setters store absolute values,
        /// so negative input becomes positive.
        /// </summary>
        protected double qualityFactor = 0.05;
        protected double marginSize = 5.0;
        public double PageWidth
        {
            get { return this.pageSize.X; }
            set { this.pageSize.X = Math.Abs(value); }
        }

        public double PageHeight
        {
            get { return this.pageSize.Y; }
            set { this.pageSize.Y = Math.Abs(value); }
        }

        public PDFPrecision Precision
        {
            get { return this.precisionLevel; }
            set { this.precisionLevel = value; }
        }

        public double Quality
        {
            get { return this.qualityFactor; }
            set { this.qualityFactor = Math.Abs(value); }
        }

        public double Margin
        {
            get { return this.marginSize; }
            set { this.marginSize = Math.Abs(value); }
        }

        public PDFExportSettings()
        {
            this.pageSize = this.defaultPageSize;
            this.XSize = 0x2000;
        }

        /// <summary>
        /// Rounds the target size in millimetres divided by Quality into XSize, which becomes the
        /// longer side before XScale is applied. Example: 200 mm at Quality 0.05 gives XSize 4000.
        /// </summary>
        protected DRect ComputeRectForSize(double size)
        {
            this.XSize = (int)Math.Round(size / this.qualityFactor);
            return base.GetExportRect();
        }

        /// <summary>
        /// Gives the rectangle the same centre as the page, in the rectangle's units (millimetres
        /// converted to PDF units, then divided by Quality). Width and height are kept. The base
        /// rectangle starts at the origin, so its centre is half its width and half its height.
        /// </summary>
        protected void CenterRect(ref DRect rect)
        {
            double width = rect.right - rect.left;
            double height = rect.bottom - rect.top;
            double pageCenterX = ((this.PageWidth / MMPerPDFUnit) / this.Quality) / 2.0;
            double pageCenterY = ((this.PageHeight / MMPerPDFUnit) / this.Quality) / 2.0;
            double rectCenterX = (rect.right + rect.left) / 2.0;
            double rectCenterY = (rect.bottom + rect.top) / 2.0;
            rect.left = pageCenterX - rectCenterX;
            rect.top = pageCenterY - rectCenterY;
            rect.right = rect.left + width;
            rect.bottom = rect.top + height;
        }

        public override DRect GetExportRect()
        {
            // Overwritten on every call, so an XScale set by a caller has no effect here.
            base.XScale = 2.8346456692913389;
            double aspect = 1.0;
            if ((this.extentsRect.Height != 0.0) && (this.extentsRect.Width != 0.0))
            {
                aspect = this.extentsRect.Width / this.extentsRect.Height;
            }
            DRect rect = DRect.BadRect;
            // Picks the side to fill first. Example: a 210 x 297 page with extents 200 x 100
            // (aspect 2). Since 105 < 594, the width minus two 5 mm margins, 200 mm, is filled.
            // The height check gives 100 mm, which fits, and centring puts the left edge 5 mm from
            // the page edge.
            if ((this.PageWidth / aspect) < (this.PageHeight * aspect))
            {
                rect = this.ComputeRectForSize(this.PageWidth - (2.0 * this.Margin));
                if (((rect.bottom - rect.top) * this.Quality) * MMPerPDFUnit > this.PageHeight)
                {
                    rect = this.ComputeRectForSize(this.PageHeight - (2.0 * this.Margin));
                }
            }
            else
            {
                rect = this.ComputeRectForSize(this.PageHeight - (2.0 * this.Margin));
                if (((rect.right - rect.left) * this.Quality) * MMPerPDFUnit > this.PageWidth)
                {
                    rect = this.ComputeRectForSize(this.PageWidth - (2.0 * this.Margin));
                }
            }
            this.CenterRect(ref rect);
            return rect;
        }

        /// <summary>
        /// The entity must be a PDFExportSettings; otherwise every 'as' cast yields null and the
        /// field reads throw.
        /// </summary>
        public override void Assign(CADPresenterSettings entity)
        {
            base.Assign(entity);
            this.marginSize = (entity as PDFExportSettings).marginSize;
            this.qualityFactor = (entity as PDFExportSettings).qualityFactor;
            this.pageSize = (entity as PDFExportSettings).pageSize;
            this.precisionLevel = (entity as PDFExportSettings).precisionLevel;
        }
    }
}
