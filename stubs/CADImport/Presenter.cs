// Stand-in for the CAD Import .NET library (namespace CADImport): the base types that 071's export settings and PDF
// exporter fragments (CADImport.Export.ExportSettings/PDFExportSettings, PdfExport.PdfExporterBase) build on. Nothing
// in the program draws or exports through them; they carry what those files use, written from those files.
using System;
using System.IO;

namespace CADImport
{
    public partial interface IAssign<T>
    {
        void Assign(T entity);
    }

    /// <summary>Settings of a drawing's presentation. It holds none of its own here; the export settings copy theirs.</summary>
    public partial class CADPresenterSettings
    {
        public virtual void Assign(CADPresenterSettings entity)
        {
        }
    }

    public enum LayoutsExportOption
    {
        All
    }

    public enum PDFPrecision
    {
        Half
    }

    /// <summary>An exporter that a drawing is handed to, layout by layout.</summary>
    public partial interface IExportHost<U>
    {
        U Settings { get; }
        bool IsModel { get; }
        object DrawTarget { get; }
        void BeforeExport(Stream stream, CADImage image);
        void AfterExport();
        void BeforeLayoutExport(int n);
        void AfterLayoutExport(int n);
        bool IncCount(CADEntity ent);
        bool FinishCount(CADEntity ent);
        void CloseFigure();
    }

    /// <summary>A drawing device for a drawing: the image drawn (cwd), its settings (cvz), and whether it was made for an image (cwa).</summary>
    public abstract partial class CADGraphics2D<T> : IDisposable
    {
        protected bool cwa;
        protected CADPresenterSettings cvz;
        protected CADImage cwd;

        public virtual void Dispose()
        {
            cwd = null;
        }
    }
}
