// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// The model file's MEP types and cable trays (012 DorsaTo's 绘制立管 lists the pipe types and piping system types and
// adds its size to the pipe type's segment; 桥架连接 joins cable trays). Their format is in ModelFile.cs's header; these
// elements are read only (a saved model keeps them as comments, as other elements the file has no form for).
using System.Globalization;
using System.Linq;
using System.Xml.Linq;
using Autodesk.Revit.DB.Electrical;
using Autodesk.Revit.DB.Plumbing;

namespace Autodesk.Revit.DB
{
    internal static partial class ModelFile
    {
        /// <summary>The element of a tag read here; null for a tag that is not.</summary>
        private static Element ReadMepTypes(XElement x)
        {
            switch (x.Name.LocalName)
            {
                case "PipeSegment":
                    var seg = new PipeSegment();
                    foreach (var s in x.Elements("Size"))
                        seg.LoadSize(new MEPSize(Len(s, "nominal"), Len(s, "inner"), Len(s, "outer"), true, true));
                    return seg;
                case "PipingSystemType": return new PipingSystemType();
                case "PipeType":
                    var pt = new PipeType();
                    var rule = new RoutingPreferenceRule(Id(x, "segment"), "");
                    rule.AddCriterion(new PrimarySizeCriterion(Len(x, "minSize"), Len(x, "maxSize")));
                    pt.RoutingPreferenceManager.AddRule(RoutingPreferenceRuleGroupType.Segments, rule);
                    return pt;
                case "CableTrayType": return new CableTrayType();
                case "CableTray":
                    var tray = new CableTray((Line)Curve(x));
                    tray.LoadSize(0, Len(x, "width"), Len(x, "height"));
                    tray.LoadLevel(Id(x, "level"));
                    tray.LoadTypeId(Id(x, "type"));
                    return tray;
                default: return null;
            }
        }
    }

    public partial class PipeSegment
    {
        /// <summary>Adds a size while a model file is read (no transaction).</summary>
        internal void LoadSize(MEPSize size) => _sizes.Add(size);
    }
}
