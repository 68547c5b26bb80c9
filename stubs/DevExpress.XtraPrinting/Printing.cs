// Stand-in for the DevExpress.XtraPrinting assembly: the export options that the grid's ExportToXls takes. Not served
// here; written from this program's callers.
namespace DevExpress.XtraPrinting
{
    public enum XlsExportMode { SingleFile, SingleFilePageByPage, DifferentFiles }
    public enum TextExportMode { Value, Text }

    public partial class XlsExportOptions
    {
        public XlsExportOptions() { }
        public XlsExportOptions(TextExportMode textExportMode) { TextExportMode = textExportMode; }
        /// <summary>Name of the worksheet written.</summary>
        public string SheetName { get; set; } = "Sheet";
        public XlsExportMode ExportMode { get; set; }
        public TextExportMode TextExportMode { get; set; } = TextExportMode.Value;
        public bool ShowGridLines { get; set; }
        public bool ExportHyperlinks { get; set; } = true;
    }
    public partial class XlsxExportOptions : XlsExportOptions { }
}
