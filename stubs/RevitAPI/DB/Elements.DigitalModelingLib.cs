// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 013 DigitalModelingLib calls: a railing's host (whether it has one, removing it, and which elements may host it),
// and the line families of a fill pattern.
using System;
using System.Collections.Generic;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.DB.Architecture
{
    public partial class Railing
    {
        /// <summary>Whether the railing stands on a host (a floor, stairs, a ramp…).</summary>
        public bool HasHost => HostId != null && HostId != ElementId.InvalidElementId;

        /// <summary>Frees the railing from its host (inside a transaction).</summary>
        public void RemoveHost() { HostId = ElementId.InvalidElementId; }

        /// <summary>Whether the element may host the railing: a floor, stairs or a ramp of the same document.</summary>
        public bool RailingCanBeHostedByElement(ElementId hostId)
        {
            var host = Document?.GetElement(hostId);
            if (host == null) return false;
            if (host is Floor) return true;
            var cat = host.Category?.Id?.IntegerValue;
            return cat == (int)BuiltInCategory.OST_Stairs || cat == (int)BuiltInCategory.OST_Ramps;
        }
    }
}

namespace Autodesk.Revit.DB
{
    /// <summary>One family of parallel hatch lines of a fill pattern (angle in radians, offset = spacing in feet).</summary>
    public partial class FillGrid
    {
        public FillGrid() { }
        public double Angle { get; set; }
        public double Offset { get; set; }
        public double Shift { get; set; }
        public UV Origin { get; set; } = new UV(0, 0);
    }

    public partial class FillPattern
    {
        /// <summary>The pattern's line families: none for a solid fill, one per non-zero spacing (the second crosses the
        /// first at a right angle).</summary>
        public IList<FillGrid> GetFillGrids()
        {
            var grids = new List<FillGrid>();
            if (IsSolidFill) return grids;
            if (Spacing1 > 0) grids.Add(new FillGrid { Angle = Angle, Offset = Spacing1 });
            if (Spacing2 > 0) grids.Add(new FillGrid { Angle = Angle + Math.PI / 2, Offset = Spacing2 });
            return grids;
        }
    }
}
