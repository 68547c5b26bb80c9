// Stand-in for the MxDraw CAD control's COM interop assembly (Interop.MxDrawXLib): the application object, the
// drawing service (a drawing opened without a control), selection sets, the dynamic-drawing context, and — the
// stand-in's own addition — MxDrawUserInput, where a test or host queues the answers a user would give.
// Written from the callers in 009 and 065. Calls that act on "the current drawing" (selection sets, ZoomAll) act on
// the drawing that was made current last: a control's (AxMxDrawX.MakeCurrentOcx, or its creation) or a service's
// (MxDrawService.MakeCurrent).
using System;
using System.Collections.Generic;

namespace MxDrawXLib
{
    /// <summary>What a control does for the calls that act on the current drawing.</summary>
    internal partial interface IMxDrawView
    {
        MxDrawDatabase ViewDatabase { get; }
        void ZoomAll();
    }

    public partial class MxDrawApplication
    {
        internal static MxDrawDatabase CurrentDatabase;
        internal static IMxDrawView CurrentView;

        internal static void MakeCurrent(MxDrawDatabase db, IMxDrawView view)
        {
            CurrentDatabase = db;
            CurrentView = view;
        }

        /// <summary>
        /// The control's licence call. The stand-in is a plain drawing control that needs no licence: it checks,
        /// stores and grants nothing, and every call works the same with or without this one.
        /// </summary>
        public void InitMxDrawOcx(string path, string company, string product, string phone, string key) { }

        /// <summary>Shows the whole of the current control's drawing.</summary>
        public void ZoomAll()
        {
            if (CurrentView != null) CurrentView.ZoomAll();
        }
    }

    /// <summary>A drawing opened without a control.</summary>
    public partial class MxDrawService
    {
        private readonly MxDrawDatabase db = new MxDrawDatabase();

        public bool Open(string fileName) { return db.ReadDwgFile(fileName, ""); }

        public void Close() { db.Clear(); }

        public MxDrawDatabase GetDatabase() { return db; }

        public void MakeCurrent() { MxDrawApplication.MakeCurrent(db, null); }
    }

    /// <summary>
    /// Entities of the current drawing's model space picked by a rule: all of them, those in or crossing a rectangle,
    /// those in or crossing a polygon; a filter (MxDrawResbuf) keeps only the type names (group code 5020) and the
    /// layers (8) it lists.
    /// </summary>
    public partial class MxDrawSelectionSet
    {
        private readonly List<MxDrawEntity> items = new List<MxDrawEntity>();

        public int Count { get { return items.Count; } }

        public MxDrawEntity Item(int index) { return items[index]; }

        public void AllSelect(MxDrawResbuf filter) { Pick(filter, e => true); }

        public void Select(MCAD_McSelect mode, MxDrawPoint point1, MxDrawPoint point2, MxDrawResbuf filter)
        {
            double x0 = Math.Min(point1.x, point2.x), x1 = Math.Max(point1.x, point2.x);
            double y0 = Math.Min(point1.y, point2.y), y1 = Math.Max(point1.y, point2.y);
            var rect = new[] { x0, y0, x1, y0, x1, y1, x0, y1 };
            bool crossing = mode == MCAD_McSelect.mcSelectionSetCrossing || mode == MCAD_McSelect.mcSelectionSetCrossingPolygon;
            Pick(filter, e => Hit.InPolygon(e.Outline(), rect, crossing));
        }

        public void SelectByPolygon(MCAD_McSelect mode, MxDrawPoints points, MxDrawResbuf filter)
        {
            var poly = new double[points.Count * 2];
            for (int i = 0; i < points.Count; i++) { poly[2 * i] = points.List[i].x; poly[2 * i + 1] = points.List[i].y; }
            bool crossing = mode == MCAD_McSelect.mcSelectionSetCrossing || mode == MCAD_McSelect.mcSelectionSetCrossingPolygon;
            Pick(filter, e => Hit.InPolygon(e.Outline(), poly, crossing));
        }

        private void Pick(MxDrawResbuf filter, Func<MxDrawEntity, bool> test)
        {
            items.Clear();
            var db = MxDrawApplication.CurrentDatabase;
            if (db == null) return;
            var types = filter == null ? null : filter.Names(5020);
            var layers = filter == null ? null : filter.Names(8);
            foreach (var e in db.ModelSpace.Entities)
            {
                if (e.Erased) continue;
                if (types != null && !types.Exists(t => string.Equals(t, e.Dxf0, StringComparison.OrdinalIgnoreCase))) continue;
                if (layers != null && !layers.Exists(l => string.Equals(l, e.Layer, StringComparison.OrdinalIgnoreCase))) continue;
                if (test(e)) items.Add(e);
            }
        }
    }

    /// <summary>Where a handler of the control's dynamic-drawing event draws its preview (shown until the next one).</summary>
    public partial class MxDrawWorldDraw
    {
        internal readonly List<MxDrawEntity> Drawn = new List<MxDrawEntity>();

        public string Layer { get; set; } = "0";
        public double LineWidth { get; set; }

        /// <summary>Draws a copy of the entity, on this context's layer.</summary>
        public void DrawEntity(MxDrawEntity entity)
        {
            var e = entity.Clone();
            e.layer = string.IsNullOrEmpty(Layer) ? "0" : Layer;
            Drawn.Add(e);
        }
    }

    /// <summary>
    /// Stand-in only (the real control asks its user): the answers to the control's interactive requests — a picked
    /// point, a picked entity, typed text — queued by a test or a host before the request is made, and taken in
    /// order. An interactive request with nothing queued, or with a queued cancel, ends as cancelled
    /// (MCAD_McUiPrStatus.mcCancel), as if the user had pressed Esc.
    /// </summary>
    public static partial class MxDrawUserInput
    {
        private static readonly Queue<object> answers = new Queue<object>();

        public static void QueuePoint(double x, double y) { lock (answers) answers.Enqueue(MxDrawPoint.Of(x, y)); }

        public static void QueueEntity(long objectId) { lock (answers) answers.Enqueue(objectId); }

        public static void QueueText(string text) { lock (answers) answers.Enqueue(text ?? ""); }

        public static void QueueCancel() { lock (answers) answers.Enqueue(null); }

        public static void Clear() { lock (answers) answers.Clear(); }

        public static int Count { get { lock (answers) return answers.Count; } }

        /// <summary>
        /// The next answer (an MxDrawPoint, an object id as Long, or a String); False when the request ends as
        /// cancelled. The stand-in's interactive members (MxDrawUiPrPoint, MxDrawUiPrEntity) take their answers here.
        /// </summary>
        internal static bool TryTake(out object answer)
        {
            lock (answers)
            {
                answer = answers.Count > 0 ? answers.Dequeue() : null;
                return answer != null;
            }
        }
    }

    /// <summary>Tests of outlines against a polygon (a selection rectangle or polygon).</summary>
    internal static partial class Hit
    {
        /// <summary>
        /// Window: every outline point lies inside the polygon. Crossing: some outline point lies inside, or some
        /// outline segment crosses the polygon's edge.
        /// </summary>
        public static bool InPolygon(List<double[]> outline, double[] poly, bool crossing)
        {
            bool any = false, all = true, hasPoint = false;
            foreach (var line in outline)
            {
                for (int i = 0; i + 1 < line.Length; i += 2)
                {
                    hasPoint = true;
                    if (Inside(line[i], line[i + 1], poly)) any = true; else all = false;
                }
                if (crossing && !any)
                    for (int i = 0; i + 3 < line.Length && !any; i += 2)
                        any = CrossesEdge(line[i], line[i + 1], line[i + 2], line[i + 3], poly);
            }
            return hasPoint && (crossing ? any : all);
        }

        private static bool Inside(double x, double y, double[] poly)
        {
            bool inside = false;
            int n = poly.Length / 2;
            for (int i = 0, j = n - 1; i < n; j = i++)
            {
                double xi = poly[2 * i], yi = poly[2 * i + 1], xj = poly[2 * j], yj = poly[2 * j + 1];
                if ((yi > y) != (yj > y) && x < (xj - xi) * (y - yi) / (yj - yi) + xi) inside = !inside;
            }
            return inside;
        }

        private static bool CrossesEdge(double ax, double ay, double bx, double by, double[] poly)
        {
            int n = poly.Length / 2;
            for (int i = 0, j = n - 1; i < n; j = i++)
                if (Segments(ax, ay, bx, by, poly[2 * j], poly[2 * j + 1], poly[2 * i], poly[2 * i + 1])) return true;
            return false;
        }

        private static bool Segments(double ax, double ay, double bx, double by, double cx, double cy, double dx, double dy)
        {
            double d1 = Cross(cx, cy, dx, dy, ax, ay), d2 = Cross(cx, cy, dx, dy, bx, by);
            double d3 = Cross(ax, ay, bx, by, cx, cy), d4 = Cross(ax, ay, bx, by, dx, dy);
            return (d1 > 0) != (d2 > 0) && (d3 > 0) != (d4 > 0);
        }

        private static double Cross(double ax, double ay, double bx, double by, double px, double py)
        {
            return (bx - ax) * (py - ay) - (by - ay) * (px - ax);
        }
    }
}
