/*
 * Shared plumbing for exporters that write to an output stream. BeforeExport stores the stream and
 * the image and resets the entity counter. BeforeLayoutExport records the layout index and copies
 * the image extents into the settings, and AfterExport disposes, which closes the stream. Settings
 * is the cvz field cast to U.
 */
using System;
using System.IO;
using CADImport;
using CADImport.Export;

namespace PdfExport
{
    internal abstract class PdfExporterBase<T, U> : CADGraphics2D<T>, IExportHost<U>, IDisposable where T : new() where U : ExportSettings
    {
        public PdfExporterBase()
        {
        }

        public PdfExporterBase(CADImage img)
        {
            this.cwa = true;
        }

        /// <summary>
        /// Closes the stream given to BeforeExport, so the caller's stream cannot be used
        /// afterwards; the field is set to null, so a second call skips it.
        /// </summary>
        public override void Dispose()
        {
            if (this.outputStream != null)
            {
                this.outputStream.Close();
                this.outputStream.Dispose();
                this.outputStream = null;
            }
            base.Dispose();
        }

        public bool IncCount(CADEntity ent)
        {
            this.entityCount += 1UL;
            return true;
        }

        public virtual bool FinishCount(CADEntity ent)
        {
            return true;
        }

        public U Settings
        {
            // Yields null when cvz is not a U, and BeforeLayoutExport then fails.
            get { return this.cvz as U; }
        }

        public bool IsModel
        {
            // Layout index 0 counts as the model layout.
            get { return this.layoutIndex == 0; }
        }

        public virtual object DrawTarget
        {
            get { return null; }
        }

        public virtual void AfterLayoutExport(int n)
        {
        }

        public virtual void BeforeLayoutExport(int n)
        {
            this.layoutIndex = n;
            U settings = this.Settings;
            settings.Extents = this.cwd.Extents;
        }

        public virtual void BeforeExport(Stream stream, CADImage image)
        {
            this.outputStream = stream;
            this.entityCount = 0UL;
            this.cwd = image;
        }

        public virtual void AfterExport()
        {
            this.Dispose();
        }

        public virtual void CloseFigure()
        {
        }

        protected Stream outputStream;

        protected ulong entityCount;

        protected int layoutIndex;
    }

}
