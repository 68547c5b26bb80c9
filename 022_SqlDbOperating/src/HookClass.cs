using CadLib;

namespace SqlDbOperating
{
    /// <summary>
    /// A hook at one end of a bar in the rebar sketches (024 DrawBitmapClass): its bend angle, the side it
    /// turns to (left 1, right -1) and, once the sketch is laid out, the two points of the segment it grows
    /// from and whether that segment is an arc.
    /// </summary>
    public class HookClass
    {
        public int HookAngle;
        public int HookOri = 1;
        public PointDouble begPt;
        public PointDouble endPt;
        public bool isArc;

        public HookClass(int hookAngle, int hookOri = 1)
        {
            HookAngle = hookAngle;
            HookOri = hookOri;
        }

        /// <summary>The segment the hook grows from, as the sketch lays it out.</summary>
        public void SetHookPoint(PointDouble spt, PointDouble ept, bool isArc)
        {
            begPt = spt;
            endPt = ept;
            this.isArc = isArc;
        }
    }
}
