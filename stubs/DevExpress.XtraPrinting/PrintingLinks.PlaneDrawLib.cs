// Stand-in for the DevExpress.XtraPrinting assembly's print links (not served here), written from 055 PlaneDrawLib's
// caller (ModifyExportSet's export of three grids into one workbook): a component that can be printed hands its
// rows (captions first, then display texts) to a link; a composite link of such links is written as an Excel 97-2003
// workbook, one worksheet per link when a page is made for each link and the mode is page by page, else all links'
// rows one after another on one worksheet.
using System.Collections.Generic;
using System.IO;
using NPOI.HSSF.UserModel;

namespace DevExpress.XtraPrinting
{
    /// <summary>A component that a link can print.</summary>
    public interface IPrintable
    {
        /// <summary>The stand-in's hand-off: the rows the component prints, its column captions first.</summary>
        IEnumerable<string[]> GetPrintRows();
    }

    /// <summary>The printing system a link writes through (it keeps nothing here).</summary>
    public partial class PrintingSystem { }

    public partial class PrintableComponentLink
    {
        public PrintableComponentLink() { }
        public PrintableComponentLink(PrintingSystem ps) { }
        public IPrintable Component { get; set; }
    }
}

namespace DevExpress.XtraPrintingLinks
{
    using DevExpress.XtraPrinting;

    /// <summary>Links printed one after another as one document.</summary>
    public partial class CompositeLink
    {
        private bool _pagePerLink;
        public CompositeLink() { }
        public CompositeLink(PrintingSystem ps) { PrintingSystem = ps; }
        public PrintingSystem PrintingSystem { get; set; }
        public List<PrintableComponentLink> Links { get; } = new List<PrintableComponentLink>();

        /// <summary>Each link starts a page of its own.</summary>
        public void CreatePageForEachLink() => _pagePerLink = true;

        public void ExportToXls(string filePath) => ExportToXls(filePath, new XlsExportOptions());

        public void ExportToXls(string filePath, XlsExportOptions options)
        {
            var book = new HSSFWorkbook();
            bool sheetPerLink = _pagePerLink && options != null && options.ExportMode == XlsExportMode.SingleFilePageByPage;
            string name = string.IsNullOrEmpty(options?.SheetName) ? "Sheet" : options.SheetName;
            NPOI.SS.UserModel.ISheet sheet = null;
            int r = 0;
            for (int i = 0; i < Links.Count; i++)
            {
                if (sheet == null || sheetPerLink)
                {
                    sheet = book.CreateSheet(sheetPerLink && i > 0 ? name + " (" + (i + 1) + ")" : name);
                    r = 0;
                }
                var rows = Links[i].Component?.GetPrintRows();
                if (rows == null) continue;
                foreach (var values in rows)
                {
                    var row = sheet.CreateRow(r++);
                    for (int c = 0; c < values.Length; c++) row.CreateCell(c).SetCellValue(values[c] ?? "");
                }
            }
            if (sheet == null) book.CreateSheet(name);
            using (var fs = new FileStream(filePath, FileMode.Create, FileAccess.Write)) book.Write(fs);
        }
    }
}
