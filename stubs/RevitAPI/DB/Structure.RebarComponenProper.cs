// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 031 RebarComponenProper's vertical joints (竖向连接) call: a bar's view geometry (its centre line at each of its
// positions, as the host draws a bar that is not free form), and a coupler placed on the end of a bar. What its
// avoidance check (避让检查) calls: a bar's body, which the host adds to its view geometry once the bar is shown solid
// (SetSolidInView): here an octagonal prism of the bar's diameter along its centre line, one per position; and a
// view's overrides of a category (none are set here, so the plain settings).
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB.Structure
{
    public partial class Rebar
    {
        /// <summary>Bars here are laid out from their centre lines, none is free form.</summary>
        public bool IsRebarFreeForm() => false;

        internal override IEnumerable<GeometryObject> BuildGeometry()
        {
            for (var i = 0; i < Count; i++)
            {
                var move = Transform.CreateTranslation(Normal * (Spacing * i));
                foreach (var c in Curves) yield return i == 0 ? c.Clone() : c.CreateTransformed(move);
            }
            var r = ((Document?.GetElement(GetTypeId()) as RebarBarType)?.BarDiameter ?? 0) / 2;
            if (!Solid || r <= 0 || Curves.Count == 0) yield break;
            // the section, clockwise in the frame's right/up coordinates as the sweep takes it
            var octagon = Enumerable.Range(0, 8).Select(k => (r * Math.Cos(-k * Math.PI / 4), r * Math.Sin(-k * Math.PI / 4))).ToList();
            for (var i = 0; i < Count; i++)
            {
                var move = Transform.CreateTranslation(Normal * (Spacing * i));
                var path = Sweeps.Chain(Curves).Select(move.OfPoint).ToList();
                yield return Sweeps.Along(path, new List<(double, List<(double, double)>)> { (0, octagon), (1, octagon) });
            }
        }
    }

    /// <summary>One end (0 start, 1 end) of a bar, for a coupler.</summary>
    public partial class RebarReinforcementData : ReinforcementData
    {
        private RebarReinforcementData() { }
        public ElementId RebarId { get; private set; }
        public int End { get; private set; }

        public static RebarReinforcementData Create(ElementId rebarId, int end)
        {
            if (end != 0 && end != 1) throw new Exceptions.ArgumentOutOfRangeException("end");
            return new RebarReinforcementData { RebarId = rebarId, End = end };
        }
    }

    public partial class RebarCoupler
    {
        private List<ReinforcementData> _data = new List<ReinforcementData>();

        /// <summary>The bar ends the coupler joins (one for a coupler on a single bar end).</summary>
        public IList<ReinforcementData> GetCoupledReinforcementData() => _data.ToList();

        /// <summary>A coupler of the type on the first bar end, joined to the second when one is given.</summary>
        public static RebarCoupler Create(Document doc, ElementId typeId, ReinforcementData pFirstData, ReinforcementData pSecondData, out RebarCouplerError error)
        {
            error = RebarCouplerError.None;
            if (!(doc.GetElement(typeId) is FamilySymbol)) throw new Exceptions.ArgumentException("typeId is not a coupler type.");
            var first = pFirstData as RebarReinforcementData ?? throw new Exceptions.ArgumentNullException("pFirstData");
            if (!(doc.GetElement(first.RebarId) is Rebar)) throw new Exceptions.ArgumentException("The first data names no bar.");
            var coupler = new RebarCoupler();
            coupler.LoadTypeId(typeId);
            coupler._data.Add(first);
            if (pSecondData != null) coupler._data.Add(pSecondData);
            return doc.Add(coupler);
        }
    }
}

namespace Autodesk.Revit.DB
{
    public partial class View
    {
        /// <summary>The view's overrides of the category: the plain settings, as no category override is set here.</summary>
        public OverrideGraphicSettings GetCategoryOverrides(ElementId categoryId) =>
            categoryId == null ? throw new Exceptions.ArgumentNullException(nameof(categoryId)) : new OverrideGraphicSettings();
    }
}
