// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 069's table conversions (独立基础表转化: RevitDwgClass.TiquAllByBoundbox) read of an imported drawing: like Revit,
// the drawing's category has a subcategory for every layer of the drawing, also for a layer that holds only texts
// (a table's texts are often on a layer of their own).
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class ImportInstance
    {
        /// <summary>The layers of the drawing's texts (TEXT and MTEXT of an ASCII DXF file); a binary file gives none.</summary>
        internal IEnumerable<string> TextLayers()
        {
            if (string.IsNullOrEmpty(FilePath) || !System.IO.File.Exists(FilePath)) return Enumerable.Empty<string>();
            var lines = System.IO.File.ReadAllLines(FilePath);
            var layers = new List<string>();
            string kind = null;
            for (int i = 0; i + 1 < lines.Length; i += 2)
            {
                var code = lines[i].Trim(); var value = lines[i + 1].Trim();
                if (code == "0") kind = value;
                else if (code == "8" && (kind == "TEXT" || kind == "MTEXT") && !layers.Contains(value)) layers.Add(value);
            }
            return layers;
        }
    }
}
