// Stand-in for the MxDraw CAD control's COM interop assembly (Interop.MxDrawXLib): what a hatch tells of itself to
// the program's drawing reader (CxFmCommon.MxDbOperation, used by 024): its fill style and its boundary loops.
using System.Collections.Generic;

namespace MxDrawXLib
{
    public partial class MxDrawHatch
    {
        /// <summary>How nested loops are filled (DXF group 75): 0 alternately, 1 the outermost only, 2 all.</summary>
        public int HatchStyle { get; set; }

        /// <summary>The number of boundary loops.</summary>
        public int NumLoops { get { return Loops.Count; } }

        /// <summary>The boundary loop at the index as a closed polyline of no database (its vertices and bulges).</summary>
        public MxDrawPolyline GetLoopAt(int index)
        {
            var pl = new MxDrawPolyline { IsClosedStatus = true };
            foreach (var v in Loops[index]) pl.Vertices.Add(new MxDrawPolyline.Vertex { Pt = v.Pt.Copy(), Bulge = v.Bulge });
            return pl;
        }
    }
}
