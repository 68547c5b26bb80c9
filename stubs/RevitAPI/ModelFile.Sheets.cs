// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// The model file's sheets and detail lines (055's 生成目录 lists a project's sheets with their title blocks, and draws
// its preview table in the view of a detail-item family, whose lines are detail items). A sheet carries its issue date
// (SHEET_ISSUE_DATE, named 图纸发布日期 in a host made with Chinese_Simplified). Sheets are not written back by Save;
// detail lines are.
//
//   <ViewSheet id="40" name="一层平面图" number="JS-01"> <Param builtIn="SHEET_ISSUE_DATE" value="2024.05"/> </ViewSheet>
//                                                              a sheet; a title block on it is a <FamilyInstance view="40">
//                                                              of a family of category OST_TitleBlocks
//   <DetailLine id="41" view="22" from="..." to="..."/>         a line (or arc, with through) drawn in one view; in a
//                                                              family file it is of the family's category
using System.Xml.Linq;

namespace Autodesk.Revit.DB
{
    internal static partial class ModelFile
    {
        /// <summary>The element of a tag read here; null for a tag that is not.</summary>
        private static Element ReadSheets(Document doc, XElement x)
        {
            switch (x.Name.LocalName)
            {
                case "ViewSheet": return new ViewSheet { SheetNumber = (string)x.Attribute("number") ?? "" };
                case "DetailLine":
                    var c = Curve(x);
                    var line = c is Arc ? (DetailCurve)new DetailArc(null, c) : new DetailLine(null, c);
                    line.OwnerViewId = Id(x, "view");
                    line.Category = doc.OwnerFamily?.FamilyCategory ?? line.Category;
                    return line;
                default: return null;
            }
        }

        /// <summary>The element written here; null for one that is not of these kinds.</summary>
        private static XElement WriteSheets(Element e) =>
            e is DetailCurve d ? Common(new XElement("DetailLine", I("view", d.OwnerViewId), CurveAttrs(d.GeometryCurve)), e) : null;
    }

    public partial class ViewSheet
    {
        /// <summary>The sheet's issue date (called from the constructor).</summary>
        private void BindIssueDate() => AddBuiltIn(BuiltInParameter.SHEET_ISSUE_DATE, StorageType.String, ParameterType.Text, "");
    }
}
