// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Whether a bar is shape driven, and its driving curves (068's 钢筋标记 finds the bars that lie on a picked face by
// them, through the version layer). A bar here is never free form, so it is shape driven; its driving curves are the
// centre line of its first bar (hooks and bend radii are not modelled).
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB.Structure
{
    public partial class Rebar
    {
        public bool IsRebarShapeDriven() => !IsRebarFreeForm();

        /// <summary>The curves that drive the bar's shape, at its first position.</summary>
        public IList<Curve> ComputeDrivingCurves()
        {
            if (!IsRebarShapeDriven()) throw new Exceptions.InvalidOperationException("The bar is not shape driven.");
            return Curves.Select(c => c.Clone()).ToList();
        }
    }
}
