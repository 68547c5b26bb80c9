/*
 * Holds the scale and size options for an export and turns the drawing extents into an output
 * rectangle whose top-left corner is at the origin. Extents must be set before GetExportRect or
 * ImageRectangle is read; the PDF exporter base sets it for each layout. When XSize is positive it
 * fixes the length of the longer side, and XScale then multiplies the result.
 */
using System;

namespace CADImport.Export
{
    public class ExportSettings : CADPresenterSettings, IAssign<ExportSettings>
    {
        protected double xScaleValue;
        protected int xSizeValue;
        protected DRect extentsRect = DRect.BadRect;
        /// <summary>
        /// Stays BadRect until it is assigned, so ImageRectangle falls back to GetExportRect.
        /// </summary>
        protected DRect imageRect = DRect.BadRect;
        protected LayoutsExportOption layoutsExportOption = LayoutsExportOption.All;
        public LayoutsExportOption LayoutsExportMode
        {
            get { return this.layoutsExportOption; }
            set { this.layoutsExportOption = value; }
        }

        internal DRect Extents
        {
            get { return this.extentsRect; }
            set { this.extentsRect = value; }
        }

        public ExportSettings()
        {
            this.xScaleValue = 1.0;
            this.xSizeValue = 0;
        }

        public virtual DRect GetExportRect()
        {
            DRect extents = this.extentsRect;
            DRect result;
            result = default(DRect);
            result.TopLeft = DPoint.Empty;
            double width = extents.right - extents.left;
            double height = Math.Abs(extents.top - extents.bottom);
            double largest = (width >= height) ? width : height;
            // Example: extents 200 wide and 100 high, with XSize 1000 and XScale 1, give factor 5
            // and the rectangle (0,0)-(1000,500). With XSize 0 only XScale applies. If the extents
            // have zero size and XSize is positive, the double division gives infinity rather than
            // an exception.
            double sizeFactor = (this.xSizeValue > 0) ? ((double)this.xSizeValue / largest) : 1.0;
            double factor = sizeFactor * this.xScaleValue;
            result.right = factor * width;
            result.bottom = factor * height;
            return result;
        }

        public virtual DRect ImageRectangle
        {
            get { return (this.imageRect == DRect.BadRect) ? this.GetExportRect() : this.imageRect; }
            set { }
        }

        public double XScale
        {
            get { return this.xScaleValue; }
            set { this.xScaleValue = value; }
        }

        public int XSize
        {
            get { return this.xSizeValue; }
            set { this.xSizeValue = value; }
        }

        /// <summary>
        /// Copies size, scale and layout mode after the presenter settings are copied; Extents is
        /// not copied.
        /// </summary>
        public void Assign(ExportSettings entity)
        {
            base.Assign(entity);
            this.xSizeValue = entity.XSize;
            this.xScaleValue = entity.XScale;
            this.layoutsExportOption = entity.LayoutsExportMode;
        }
    }
}
