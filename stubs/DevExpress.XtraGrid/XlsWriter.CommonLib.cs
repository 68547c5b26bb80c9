// Part of the DevExpress.XtraGrid stand-in: the Excel 97-2003 (.xls, BIFF8) file that a grid view's ExportToXls
// writes, made with NPOI's HSSF: one sheet, the column captions in the first row, the cells' display texts below.
using System.Collections.Generic;
using System.IO;
using NPOI.HSSF.UserModel;

namespace DevExpress.XtraGrid.Views.Base
{
    internal static partial class XlsWriter
    {
        internal static void Write(string filePath, string sheetName, IEnumerable<string[]> rows)
        {
            var book = new HSSFWorkbook();
            var sheet = book.CreateSheet(string.IsNullOrEmpty(sheetName) ? "Sheet" : sheetName);
            int r = 0;
            foreach (var values in rows)
            {
                var row = sheet.CreateRow(r++);
                for (int c = 0; c < values.Length; c++) row.CreateCell(c).SetCellValue(values[c] ?? "");
            }
            using (var fs = new FileStream(filePath, FileMode.Create, FileAccess.Write)) book.Write(fs);
        }
    }
}
