// Stand-in for the CAD Import .NET library (namespace CADImport): points, rectangles, matrices and the list type
// that the library's own files in 071_CADImport and the callers in 015/024 use. Written from those callers.
using System;
using System.Collections;
using System.Collections.Generic;

namespace CADImport
{
    /// <summary>A point or vector of the drawing (drawing units).</summary>
    [Serializable]
    public partial struct DPoint
    {
        public double X;
        public double Y;
        public double Z;

        public static readonly DPoint Empty = new DPoint(0.0, 0.0, 0.0);

        public DPoint(double x, double y, double z)
        {
            X = x;
            Y = y;
            Z = z;
        }

        public static bool operator ==(DPoint a, DPoint b) { return a.X == b.X && a.Y == b.Y && a.Z == b.Z; }
        public static bool operator !=(DPoint a, DPoint b) { return !(a == b); }
        public override bool Equals(object obj) { return obj is DPoint && this == (DPoint)obj; }
        public override int GetHashCode() { return X.GetHashCode() ^ (Y.GetHashCode() << 7) ^ (Z.GetHashCode() << 13); }
        public override string ToString() { return "(" + X + ", " + Y + ", " + Z + ")"; }
    }

    /// <summary>A 2D point (export page sizes).</summary>
    [Serializable]
    public partial struct CAD2DPoint
    {
        public double X;
        public double Y;

        public CAD2DPoint(double x, double y)
        {
            X = x;
            Y = y;
        }
    }

    /// <summary>
    /// An axis-aligned box. In drawing boxes Y grows upwards: top is the largest Y, bottom the smallest; z1 and z2
    /// are the lowest and highest Z. BadRect is the empty box that Expand grows from.
    /// </summary>
    [Serializable]
    public partial struct DRect
    {
        public double left;
        public double top;
        internal double z1;
        public double right;
        public double bottom;
        internal double z2;

        public static readonly DRect BadRect = new DRect(double.MaxValue, -double.MaxValue, double.MaxValue,
            -double.MaxValue, double.MaxValue, -double.MaxValue);

        internal DRect(double left, double top, double z1, double right, double bottom, double z2)
        {
            this.left = left;
            this.top = top;
            this.z1 = z1;
            this.right = right;
            this.bottom = bottom;
            this.z2 = z2;
        }

        public DPoint TopLeft
        {
            get { return new DPoint(left, top, z1); }
            set { left = value.X; top = value.Y; z1 = value.Z; }
        }

        public DPoint BottomRight
        {
            get { return new DPoint(right, bottom, z2); }
            set { right = value.X; bottom = value.Y; z2 = value.Z; }
        }

        public double Width { get { return right - left; } }

        public double Height { get { return top - bottom; } }

        public DPoint Center { get { return new DPoint((left + right) / 2.0, (top + bottom) / 2.0, (z1 + z2) / 2.0); } }

        public static bool IsBadRect(DRect rect)
        {
            return rect.left > rect.right || rect.bottom > rect.top;
        }

        internal void Expand(DPoint p)
        {
            if (p.X < left) left = p.X;
            if (p.X > right) right = p.X;
            if (p.Y > top) top = p.Y;
            if (p.Y < bottom) bottom = p.Y;
            if (p.Z < z1) z1 = p.Z;
            if (p.Z > z2) z2 = p.Z;
        }

        internal void Expand(DRect r)
        {
            if (IsBadRect(r)) return;
            Expand(r.TopLeft);
            Expand(r.BottomRight);
        }

        public static bool operator ==(DRect a, DRect b)
        {
            return a.left == b.left && a.top == b.top && a.z1 == b.z1 && a.right == b.right && a.bottom == b.bottom && a.z2 == b.z2;
        }

        public static bool operator !=(DRect a, DRect b) { return !(a == b); }
        public override bool Equals(object obj) { return obj is DRect && this == (DRect)obj; }
        public override int GetHashCode() { return left.GetHashCode() ^ (top.GetHashCode() << 5) ^ (right.GetHashCode() << 11) ^ (bottom.GetHashCode() << 17); }
    }

    /// <summary>
    /// A 2D affine transform with a Z shift: x' = A11·x + A12·y + DX, y' = A21·x + A22·y + DY, z' = z + DZ.
    /// </summary>
    [Serializable]
    public partial class CADMatrix
    {
        internal double A11 = 1.0, A12, A21, A22 = 1.0, DX, DY, DZ;

        /// <summary>Scale by (sx, sy), turn by angle degrees, then move to origin.</summary>
        internal static CADMatrix Build(double sx, double sy, double angle, DPoint origin)
        {
            double a = angle * Math.PI / 180.0;
            double c = Math.Cos(a), s = Math.Sin(a);
            return new CADMatrix { A11 = c * sx, A12 = -s * sy, A21 = s * sx, A22 = c * sy, DX = origin.X, DY = origin.Y, DZ = origin.Z };
        }

        internal DPoint PtXMat(DPoint p)
        {
            return new DPoint(A11 * p.X + A12 * p.Y + DX, A21 * p.X + A22 * p.Y + DY, p.Z + DZ);
        }
    }

    public static partial class CADMath
    {
        public static double Sqr(double value)
        {
            return value * value;
        }
    }

    public static partial class CADConst
    {
        /// <summary>
        /// Disposes an object; for a list, disposes its disposable items and empties it first.
        /// </summary>
        public static void DisposeObject(object obj)
        {
            if (obj == null) return;
            IEnumerable items = obj as IEnumerable;
            if (items != null && !(obj is string))
            {
                foreach (object item in items)
                {
                    IDisposable d = item as IDisposable;
                    if (d != null) d.Dispose();
                }
                IList list = obj as IList;
                if (list != null && !list.IsReadOnly) list.Clear();
            }
            IDisposable disposable = obj as IDisposable;
            if (disposable != null) disposable.Dispose();
        }
    }

    /// <summary>The library's list type: a List that can clone itself (a shallow copy).</summary>
    [Serializable]
    public partial class CADCollection<T> : List<T>, ICloneable
    {
        public CADCollection()
        {
        }

        internal CADCollection(IEnumerable<T> items) : base(items)
        {
        }

        public object Clone()
        {
            return new CADCollection<T>(this);
        }
    }
}
