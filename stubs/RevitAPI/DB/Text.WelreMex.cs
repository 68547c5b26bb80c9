// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// The extent of a text note (040 ElementReplaceBLL finds the element a label stands beside from the label's box): the
// text's lines on paper, scaled by its view, laid from the note's point along its reading direction and down.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class TextNote
    {
        internal override IEnumerable<XYZ> ExtentPoints()
        {
            var type = Document?.GetElement(GetTypeId());
            double size = type?.get_Parameter(BuiltInParameter.TEXT_SIZE)?.AsDouble() ?? 0;
            if (size <= 0) size = 2.5 / 304.8;
            double factor = type?.get_Parameter(BuiltInParameter.TEXT_WIDTH_SCALAR)?.AsDouble() ?? 0;
            if (factor <= 0) factor = 1;
            int scale = (Document?.GetElement(OwnerViewId) as View)?.Scale ?? 100;
            var lines = (Text ?? "").Split(new[] { "\r\n", "\r", "\n" }, StringSplitOptions.None);
            double height = size * scale, width = lines.Max(l => l.Length) * height * factor;
            double start = Alignment == HorizontalTextAlignment.Center ? -width / 2 : Alignment == HorizontalTextAlignment.Right ? -width : 0;
            XYZ along = BaseDirection, up = UpDirection, o = Coord;
            yield return o + along * start;
            yield return o + along * (start + width);
            yield return o + along * start - up * (height * lines.Length);
            yield return o + along * (start + width) - up * (height * lines.Length);
        }
    }
}
