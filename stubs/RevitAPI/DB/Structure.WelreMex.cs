// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Placing a bar from its centre-line curves in a host (019 RebarCreateClass, 027 BaseGraphy), the bar type it takes
// (019 RvtRebarParam), so that a model can hold the bars that 040 ViewRebarCurveExecute draws.
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB.Structure
{
    public enum RebarStyle { Standard = 0, StirrupTie = 1 }

    public partial class RebarBarType
    {
        /// <summary>A new bar type in the document (inside a transaction).</summary>
        public static RebarBarType Create(Document doc) => doc.Add(new RebarBarType());
    }

    public partial class Rebar
    {
        /// <summary>One bar along the curves, placed in the host, in the plane of the normal given (inside a
        /// transaction). Its hooks and style are kept (hooks add no curves); no shape is made.</summary>
        public static Rebar CreateFromCurves(Document doc, RebarStyle style, RebarBarType barType, RebarHookType startHook, RebarHookType endHook,
            Element host, XYZ norm, IList<Curve> curves, RebarHookOrientation startHookOrient, RebarHookOrientation endHookOrient,
            bool useExistingShapeIfPossible, bool createNewShape)
        {
            if (barType == null || host == null || norm == null) throw new Exceptions.ArgumentNullException(barType == null ? "barType" : host == null ? "host" : "norm");
            if (curves == null || curves.Count == 0) throw new Exceptions.ArgumentException("The bar needs curves.");
            var bar = new Rebar { HostId = host.Id, _normal = norm.Normalize() };
            bar.Curves = curves.Select(c => c.Clone()).ToList();
            bar.LoadHooks(startHook?.Id ?? ElementId.InvalidElementId, endHook?.Id ?? ElementId.InvalidElementId); bar.LoadStyle(style);
            bar.LoadTypeId(barType.Id);
            return doc.Add(bar);
        }
    }
}
