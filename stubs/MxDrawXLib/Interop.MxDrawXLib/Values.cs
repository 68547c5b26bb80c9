// Stand-in for the MxDraw CAD control's COM interop assembly (Interop.MxDrawXLib): the value types the program
// hands to the control and gets back from it — points, point lists, colours, result buffers and the MCAD_* enums.
// Written from the callers in 009, 024, 027, 055, 065 and 066. The COM coclass forms (MxDrawPointClass, …) are
// subclasses of the plain ones here, so both `New MxDrawPoint` and `New MxDrawPointClass` give a point.
using System;
using System.Collections.Generic;
using System.Drawing;

namespace MxDrawXLib
{
    /// <summary>An entity's or a layer's colour by its index (the standard CAD colour numbers).</summary>
    public enum MCAD_COLOR
    {
        mcByBlock = 0,
        mcRed = 1,
        mcYellow = 2,
        mcGreen = 3,
        mcCyan = 4,
        mcBlue = 5,
        mcMagenta = 6,
        mcWhite = 7,
        mcByLayer = 256
    }

    /// <summary>What an interactive request ends with.</summary>
    public enum MCAD_McUiPrStatus
    {
        mcOk = 0,
        mcCancel = 1
    }

    /// <summary>How a selection set picks entities from a rectangle or a polygon.</summary>
    public enum MCAD_McSelect
    {
        mcSelectionSetWindow = 0,
        mcSelectionSetCrossing = 1,
        mcSelectionSetWindowPolygon = 2,
        mcSelectionSetCrossingPolygon = 3
    }

    public enum MCAD_McHorizontalAlignment
    {
        mcHorizontalAlignmentLeft = 0,
        mcHorizontalAlignmentCenter = 1,
        mcHorizontalAlignmentRight = 2
    }

    public enum MCAD_McVerticalAlignment
    {
        mcVerticalAlignmentBaseline = 0,
        mcVerticalAlignmentBottom = 1,
        mcVerticalAlignmentMiddle = 2,
        mcVerticalAlignmentTop = 3
    }

    /// <summary>A point of the drawing (x, y, z in drawing units).</summary>
    public partial class MxDrawPoint
    {
        public MxDrawPoint() { }
        internal MxDrawPoint(double x, double y, double z = 0) { this.x = x; this.y = y; this.z = z; }

        public double x { get; set; }
        public double y { get; set; }
        public double z { get; set; }

        public double DistanceTo(MxDrawPoint pt)
        {
            double dx = pt.x - x, dy = pt.y - y, dz = pt.z - z;
            return Math.Sqrt(dx * dx + dy * dy + dz * dz);
        }

        public bool IsEqualTo(MxDrawPoint pt, double tol = 1e-6)
        {
            return pt != null && DistanceTo(pt) <= tol;
        }

        internal MxDrawPoint Copy() { return new MxDrawPointClass { x = x, y = y, z = z }; }
        internal static MxDrawPoint Of(double x, double y, double z = 0) { return new MxDrawPointClass { x = x, y = y, z = z }; }
        public override string ToString() { return x + "," + y + "," + z; }
    }

    public partial class MxDrawPointClass : MxDrawPoint { }

    /// <summary>A list of points.</summary>
    public partial class MxDrawPoints
    {
        internal readonly List<MxDrawPoint> List = new List<MxDrawPoint>();

        public int Count { get { return List.Count; } }

        public MxDrawPoint Item(int index) { return List[index]; }

        public void Add2(MxDrawPoint pt) { List.Add(pt.Copy()); }
    }

    public partial class MxDrawPointsClass : MxDrawPoints { }

    /// <summary>A colour: by layer, by block, a colour index, or red/green/blue.</summary>
    public partial class MxDrawMcCmColor
    {
        // colour index 0..256 (0 by block, 256 by layer), or -1 when the colour is given by red/green/blue
        internal int Index = (int)MCAD_COLOR.mcByLayer;
        internal int Rgb;

        public void SetRGB(int red, int green, int blue)
        {
            Index = -1;
            Rgb = (red & 255) << 16 | (green & 255) << 8 | (blue & 255);
        }

        internal bool IsByLayer { get { return Index == (int)MCAD_COLOR.mcByLayer; } }
        internal bool IsByBlock { get { return Index == (int)MCAD_COLOR.mcByBlock; } }

        internal MxDrawMcCmColor Copy() { return new MxDrawMcCmColorClass { Index = Index, Rgb = Rgb }; }

        internal Color ToColor() { return Index < 0 ? Color.FromArgb(Rgb >> 16 & 255, Rgb >> 8 & 255, Rgb & 255) : IndexColor(Index); }

        /// <summary>The screen colour of a colour index (the first nine standard ones, grey for the rest).</summary>
        internal static Color IndexColor(int index)
        {
            switch (index)
            {
                case 1: return Color.FromArgb(255, 0, 0);
                case 2: return Color.FromArgb(255, 255, 0);
                case 3: return Color.FromArgb(0, 255, 0);
                case 4: return Color.FromArgb(0, 255, 255);
                case 5: return Color.FromArgb(0, 0, 255);
                case 6: return Color.FromArgb(255, 0, 255);
                case 8: return Color.FromArgb(128, 128, 128);
                case 9: return Color.FromArgb(192, 192, 192);
                case 7: case 0: case 256: return Color.FromArgb(255, 255, 255);
                default: return Color.FromArgb(160, 160, 160);
            }
        }
    }

    public partial class MxDrawMcCmColorClass : MxDrawMcCmColor { }

    /// <summary>
    /// A result buffer: a list of typed values (strings with their group codes, numbers, points, object ids). It
    /// carries arguments and results of the control's calls, extended data and selection filters (group code 5020:
    /// entity type names, comma-separated; 8: layer names).
    /// </summary>
    public partial class MxDrawResbuf
    {
        internal sealed partial class Entry
        {
            public int Code;
            public object Value;       // a string, or an object id (long) with the object in Obj when it is at hand
            public MxDrawMcDbObject Obj;
            public bool IsId;
        }

        internal readonly List<Entry> Items = new List<Entry>();

        public int Count { get { return Items.Count; } }

        public void AddStringEx(string value, int code) { Items.Add(new Entry { Code = code, Value = value ?? "" }); }
        internal void AddString(string value) { AddStringEx(value, 1000); }
        public void AddObjectId(long id) { Items.Add(new Entry { Code = 1005, Value = id, IsId = true }); }

        internal void AddObject(MxDrawMcDbObject obj)
        {
            Items.Add(new Entry { Code = 1005, Value = obj.ObjectID, Obj = obj, IsId = true });
        }

        public string AtString(int index)
        {
            if (index < 0 || index >= Items.Count) return "";
            object v = Items[index].Value;
            return v == null ? "" : Convert.ToString(v, System.Globalization.CultureInfo.InvariantCulture);
        }

        public long AtObjectId(int index) { return Items[index].IsId ? (long)Items[index].Value : 0; }

        public MxDrawMcDbObject AtObject(int index)
        {
            Entry e = Items[index];
            if (!e.IsId) return null;
            return e.Obj ?? MxDrawDatabase.FindObject((long)e.Value);
        }

        public void RemoveAll() { Items.Clear(); }

        /// <summary>The strings under one group code (the filter's type or layer names), split at commas.</summary>
        internal List<string> Names(int code)
        {
            List<string> names = null;
            foreach (Entry e in Items)
            {
                if (e.Code != code || !(e.Value is string)) continue;
                if (names == null) names = new List<string>();
                foreach (string s in ((string)e.Value).Split(','))
                    if (s.Trim() != "") names.Add(s.Trim());
            }
            return names;
        }
    }

    public partial class MxDrawResbufClass : MxDrawResbuf { }
}
