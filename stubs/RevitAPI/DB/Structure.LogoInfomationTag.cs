// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// A bar's own parameters as the host's user interface names them, which 068 LogoInfomation's rebar tags read off each
// bar: 钢筋编号 (the bar's number, a text, empty until the bars are numbered), 样式 (its style: 标准, or 镫筋/箍筋 for a
// stirrup or tie), 造型 (its shape, read only), 数量 (the number of bars its layout places, read only), 注释 and 标记
// (the comments and mark texts every instance has), 钢筋直径 (its bar type's diameter) and 钢筋长度 (the length of one bar's
// centre line), both read only; and its extent (bounding box): its centre line at the first and the
// last of its positions, which lie at the spacing along its normal. A tag's leader end and elbow (the 2016-2017 form of
// the tag's leader points), where the program puts a free leader.
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB.Structure
{
    public partial class Rebar
    {
        internal override void BindParameters()
        {
            // a copy keeps the texts and style it was given
            string Text(string name) => LookupParameter(name)?.AsString() ?? "";
            AddParameter("钢筋编号", StorageType.String, ParameterType.Text, Text("钢筋编号"));
            var style = AddParameter("样式", StorageType.Integer, ParameterType.Integer, LookupParameter("样式")?.AsInteger() ?? 0);
            style.ValueText = () => style.AsInteger() == 1 ? "镫筋/箍筋" : "标准";
            Params.Add(new Parameter(this, "造型", BuiltInParameter.INVALID, StorageType.ElementId, ParameterType.Invalid, null, true, () => RebarShapeId));
            Params.Add(new Parameter(this, "数量", BuiltInParameter.INVALID, StorageType.Integer, ParameterType.Integer, null, true, () => Count));
            AddParameter("注释", StorageType.String, ParameterType.Text, Text("注释"));
            AddParameter("标记", StorageType.String, ParameterType.Text, Text("标记"));
            Params.Add(new Parameter(this, "钢筋直径", BuiltInParameter.REBAR_BAR_DIAMETER, StorageType.Double, ParameterType.Length, null, true, () => (Document?.GetElement(GetTypeId()) as RebarBarType)?.BarDiameter ?? 0.0));
            Params.Add(new Parameter(this, "钢筋长度", BuiltInParameter.INVALID, StorageType.Double, ParameterType.Length, null, true, () => Curves.Sum(c => c.Length)));
            BindHookParameters();
        }

        internal override IEnumerable<XYZ> ExtentPoints()
        {
            var first = Curves.SelectMany(c => c.Tessellate()).ToList();
            var last = Normal * (Spacing * (Count - 1));
            return first.Concat(first.Select(p => p + last));
        }
    }
}

namespace Autodesk.Revit.DB
{
    public partial class IndependentTag
    {
        public XYZ LeaderEnd { get; set; }
        public XYZ LeaderElbow { get; set; }
    }
}
