/*
 * Expands a linetype pattern into pairs of points, where each pair is one drawn piece: a dash, a
 * zero-length dot, or one edge of a shape or text glyph. Raw pattern entries go into Elements.
 * Loaded must then build SimpleElements, PatternLength and MaxSize, which Line, Poly and Curve
 * read as they walk the geometry. Positive values are dashes, negative values gaps and zero values
 * dots, while complex entries place stored polylines at the current position. HatchLine works from
 * a separate double array and overwrites PatternLength with the sum of that array.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Linq;

namespace CADImport
{
    [Serializable]
    public class SGLines : IDisposable
    {
        /// <summary>
        /// Raw pattern entries as given; only Loaded turns them into the simpleElements used for
        /// drawing.
        /// </summary>
        private CADCollection<LTypeElementStruct> elements;
        /// <summary>
        /// Drawing sequence built by Loaded: plain values (ComplexType 0), or polylines with
        /// ComplexType 1, 2, 5 or 6.
        /// </summary>
        private CADCollection<SimpleLTypeElementStruct> simpleElements;
        /// <summary>
        /// When false, GetStartOffset shares the length left over after the whole patterns with the
        /// first dash.
        /// </summary>
        private bool isUniform;
        /// <summary>
        /// Sum of the absolute entry values, in pattern units; line lengths are divided by Scale
        /// before being compared with it.
        /// </summary>
        private double patternLength;
        private double scale;
        /// <summary>
        /// Pattern length plus the width and height of the box of every complex entry, set by
        /// Loaded.
        /// </summary>
        private double maxSize;

        /// <summary>
        /// Appends origin + direction * factor. Because direction is the full segment vector,
        /// factor 0 gives the segment start and factor 1 its end.
        /// </summary>
        private void AddPointAlong(CADCollection<DPoint> points, DPoint origin, DPoint direction, double factor)
        {
            DPoint item = default(DPoint);
            item.X = origin.X + direction.X * factor;
            item.Y = origin.Y + direction.Y * factor;
            item.Z = origin.Z + direction.Z * factor;
            points.Add(item);
        }

        /// <summary>
        /// Places a polyline vertex: offset is rotated in the XY plane by the given sin and cos,
        /// scaled, and added to the point at factor along direction. Z is only scaled, not rotated.
        /// </summary>
        private void AddTransformedPoint(CADCollection<DPoint> points, DPoint origin, DPoint direction, DPoint offset, 
            double factor, double scaleFactor, double sin, double cos)
        {
            DPoint item = default(DPoint);
            item.X = origin.X + direction.X * factor + (cos * offset.X - sin * offset.Y) * scaleFactor;
            item.Y = origin.Y + direction.Y * factor + (sin * offset.X + cos * offset.Y) * scaleFactor;
            item.Z = origin.Z + direction.Z * factor + offset.Z * scaleFactor;
            points.Add(item);
        }

        /// <summary>
        /// True when the line is drawn as one piece: zero length, no whole pattern fitting, a zero
        /// pattern, more than 1000 repeats, or no entries built by Loaded.
        /// </summary>
        private bool DrawAsSolid(double length, int patternCount)
        {
            bool result = ((length == 0.0) || (patternCount == 0)) || ((this.patternLength == 0.0) || (patternCount > 0x3e8)) ||
                 (this.simpleElements.Count == 0);
            return result;
        }

        /// <summary>
        /// Returns the direction of vector in radians from 0 up to 2π, measured counterclockwise
        /// from +X; Z is ignored.
        /// </summary>
        private double GetAngle(DPoint vector)
        {
            // Each component is 1 when the matching coordinate is negative and 0 otherwise.
            Point quadrant = new Point(Convert.ToInt32((vector.X < 0.0)), Convert.ToInt32((vector.Y < 0.0)));
            double absX = Math.Abs(vector.X);
            double angle = 0.0;
            // Nearly vertical: π/2 when Y is zero or positive, 3π/2 when Y is negative.
            if (absX < 1e-06)
            {
                return (3.1415926535897931 * (0.5 + quadrant.Y));
            }
            // Reference angle from 0 to π/2, then mapped by quadrant: key 1 (X ≥ 0, Y < 0) gives
            // 2π minus it, key 2 (X < 0, Y ≥ 0) gives π minus it, and key 3 adds π. Example: (-1,
            // -1) gives π/4 + π = 5π/4.
            angle = Math.Atan(Math.Abs(vector.Y) / absX);
            switch ((int)((((uint)quadrant.X) << 1) + quadrant.Y))
            {
                case 1:
                    return (6.2831853071795862 - angle);

                case 2:
                    return (3.1415926535897931 - angle);

                case 3:
                    angle += 3.1415926535897931;
                    break;
            }
            return angle;
        }

        /// <summary>
        /// Draws every edge of each stored polyline as a separate point pair, so a polyline of n
        /// vertices adds 2(n-1) points. With fixedAngle the shapes keep their own orientation;
        /// otherwise they turn to follow direction.
        /// </summary>
        private void AddComplexElement(CADCollection<DPoint> points, CADCollection<CADCollection<DPoint>> 
            polylines, DPoint origin, DPoint direction, double factor, bool fixedAngle)
        {
            double sin = 0.0;
            double cos = 1.0;
            if (!fixedAngle)
            {
                double angle = this.GetAngle(direction);
                sin = Math.Sin(angle);
                cos = Math.Cos(angle);
            }
            for (int i = 0; i < polylines.Count; i++)
            {
                var list = polylines[i];
                if (list != null)
                {
                    for (int j = 0; j <= (list.Count - 2); j++)
                    {
                        this.AddTransformedPoint(points, origin, direction, list[j], factor, this.Scale, sin, cos);
                        this.AddTransformedPoint(points, origin, direction, list[j + 1], factor, this.Scale, sin, cos);
                    }
                }
            }
        }

        /// <summary>
        /// Extra distance added to the first step of a walk. It is the first entry's length when
        /// that entry is a plain value, and 0 otherwise. For non-uniform patterns it is the average
        /// of that length and the leftover. Example: length 25, PatternLength 10, two whole
        /// patterns and a first dash of 4 give leftover 5 and offset (4 + 5) / 2 = 4.5.
        /// </summary>
        private double GetStartOffset(double length, double patternCount)
        {
            if (this.SimpleElements.Count == 0)
            {
                return 0.0;
            }
            SimpleLTypeElementStruct firstElement = this.SimpleElements[0];
            double offset = Math.Abs(firstElement.Value) * Convert.ToInt32(firstElement.ComplexType == 0);
            if (!this.IsUniform)
            {
                double rest = length - (this.PatternLength * patternCount);
                return (0.5 * (offset + rest));
            }
            return offset;
        }

        /// <summary>
        /// Floor computed through rounding: 2.7 rounds to 3, which is above 2.7, so 2 is returned;
        /// -1.5 rounds to -2, which is kept.
        /// </summary>
        internal static int FloorToInt(double value)
        {
            int result = (int)Math.Round(value);
            if (result > value)
            {
                result--;
            }
            return result;
        }

        /// <summary>
        /// Adds the point at distance along the line from origin, using the unit direction
        /// dx/length, dy/length, with Z set to 0. Each call also moves elementIndex on to the next
        /// entry.
        /// </summary>
        private void AddHatchPoint(DPoint origin, double distance, double length, double dx, double dy, ArrayList points, 
            ref int elementIndex)
        {
            DPoint item = default(DPoint);
            item.X = origin.X + ((dx * distance) / length);
            item.Y = origin.Y + ((dy * distance) / length);
            item.Z = 0.0;
            points.Add(item);
            this.NextIndex(ref elementIndex);
        }

        /// <summary>
        /// Cyclic increment that wraps at Elements.Count, not at the length of the hatch pattern
        /// array.
        /// </summary>
        private void NextIndex(ref int index)
        {
            index++;
            if (index > (this.Elements.Count - 1))
            {
                index = 0;
            }
        }

        /// <summary>
        /// Cuts the segment start-end into the dashes of a hatch pattern whose phase is fixed by
        /// basePoint and appends the dash endpoints to points. A point is emitted only where
        /// consecutive entries change sign, so neighbouring dashes, or neighbouring gaps, merge
        /// into one piece.
        /// </summary>
        private void HatchLineCore(double[] pattern, DPoint start, DPoint end, DPoint basePoint, ArrayList points)
        {
            int index = 0;
            int elementIndex = 0;
            int steps = 0;
            // Rounds the entry count down to even: a pattern of 5 entries uses 4.
            int count = (pattern.Length >> 1) << 1;
            float distance = 0f;
            float endDistance = 0f;
            float angle = 0f;
            DPoint first = start;
            // Overwrites the PatternLength that Line and Curve also read.
            this.patternLength = 0.0;
            for (index = 0; index < count; index++)
            {
                this.patternLength += Math.Abs(pattern[index]);
            }
            double dx = end.X - first.X;
            double dy = end.Y - ((double)first.Y);
            double length = Math.Sqrt(CADMath.Sqr(dx) + CADMath.Sqr(dy));
            // Very short lines, and lines that would hold more than 1000 repeats, are drawn solid
            // as one pair.
            if ((Math.Abs(length) < 9.9999997473787516E-05) || ((length / this.patternLength) > 1000.0))
            {
                if (length == 0.0)
                {
                    end = first;
                }
                points.Add(first);
                points.Add(end);
            }
            else
            {
                // Slope angle from -π/2 to π/2; vertical lines use π/2.
                if (first.X != end.X)
                {
                    angle = (float)Math.Atan((end.Y - first.Y) / (end.X - first.X));
                }
                else
                {
                    angle = (float)1.5707963267948966;
                }
                // Moves basePoint along the line by whole pattern lengths, which keeps the phase
                // unchanged. Distance d is measured from the endpoint with the lower Y. When
                // basePoint is above an endpoint it moves toward lower Y by floor(d /
                // PatternLength) + 1 patterns; otherwise it moves toward higher Y by floor(d /
                // PatternLength) patterns.
                if ((Math.Abs((double)(basePoint.Y - first.Y)) >= 1E-06) || (Math.Abs((double)(basePoint.Y - end.Y)) >= 1E-06))
                {
                    if (first.Y < end.Y)
                    {
                        distance = (float)Math.Sqrt(CADMath.Sqr((double)(first.X - basePoint.X)) + CADMath.Sqr(
                            (double)(first.Y - basePoint.Y)));
                    }
                    else
                    {
                        distance = (float)Math.Sqrt(CADMath.Sqr((double)(end.X - basePoint.X)) + CADMath.Sqr(
                            (double)(end.Y - basePoint.Y)));
                    }
                    if ((basePoint.Y > first.Y) || (basePoint.Y > end.Y))
                    {
                        steps = FloorToInt((double)(distance / this.patternLength)) + 1;
                        if (Math.Abs((double)(angle - 1.5707963267948966)) > 1E-06)
                        {
                            if (Math.Tan((double)angle) >= 0.0)
                            {
                                basePoint.X = (float)(basePoint.X - ((this.patternLength * steps) * Math.Cos(angle)));
                                basePoint.Y = (float)(basePoint.Y - ((this.patternLength * steps) * Math.Sin(angle)));
                            }
                            else
                            {
                                basePoint.X = (float)(basePoint.X + ((this.patternLength * steps) * Math.Cos(angle)));
                                basePoint.Y = (float)(basePoint.Y + ((this.patternLength * steps) * Math.Sin(angle)));
                            }
                        }
                        else
                        {
                            basePoint.Y -= this.patternLength * steps;
                        }
                    }
                    else
                    {
                        steps = FloorToInt((double)(distance / this.patternLength));
                        if (Math.Abs((double)(angle - 1.5707963267948966)) > 1E-06)
                        {
                            if (Math.Tan((double)angle) >= 0.0)
                            {
                                basePoint.X = (float)(basePoint.X + ((this.patternLength * steps) * Math.Cos(angle)));
                                basePoint.Y = (float)(basePoint.Y + ((this.patternLength * steps) * Math.Sin(angle)));
                            }
                            else
                            {
                                basePoint.X = (float)(basePoint.X - ((this.patternLength * steps) * Math.Cos(angle)));
                                basePoint.Y = (float)(basePoint.Y - ((this.patternLength * steps) * Math.Sin(angle)));
                            }
                        }
                        else
                        {
                            basePoint.Y += this.patternLength * steps;
                        }
                    }
                }
                else
                {
                    // Horizontal case: the same shift along X only, measured from the endpoint
                    // with the smaller X.
                    if (first.X < end.X)
                    {
                        distance = (float)Math.Sqrt(CADMath.Sqr((double)(first.X - basePoint.X)) + CADMath.Sqr(
                            (double)(first.Y - basePoint.Y)));
                    }
                    else
                    {
                        distance = (float)Math.Sqrt(CADMath.Sqr((double)(end.X - basePoint.X)) + CADMath.Sqr(
                            (double)(end.Y - basePoint.Y)));
                    }
                    if ((basePoint.X > first.X) || (basePoint.X > end.X))
                    {
                        steps = FloorToInt((double)(distance / this.patternLength)) + 1;
                        basePoint.X -= this.patternLength * steps;
                    }
                    else
                    {
                        steps = FloorToInt((double)(distance / this.patternLength));
                        basePoint.X += this.patternLength * steps;
                    }
                }
                // Distances from the shifted basePoint to both ends. The walk starts from the
                // nearer end, swapping the endpoints when needed, and distance becomes the phase
                // into the pattern at that start.
                distance = (float)Math.Sqrt(CADMath.Sqr((double)(first.X - basePoint.X)) + CADMath.Sqr((double)
                    (first.Y - basePoint.Y)));
                endDistance = (float)Math.Sqrt(CADMath.Sqr((double)(end.X - basePoint.X)) + CADMath.Sqr((double)
                    (end.Y - basePoint.Y)));
                if (distance > endDistance)
                {
                    distance = endDistance;
                    DPoint swap = first;
                    first = end;
                    end = swap;
                    dx = (float)(end.X - first.X);
                    dy = (float)(end.Y - first.Y);
                }
                double offset = 0.0;
                // Finds the pattern entry the start falls inside: index is the first entry whose
                // running sum reaches distance, and offset is the part of that entry still left.
                // Example: pattern 3, -2 with distance 4 gives sums 3 and 5, so index is 1 (a gap)
                // with 1 unit remaining and no opening point.
                if (this.patternLength != distance)
                {
                    index = -1;
                    float sum = 0f;
                    do
                    {
                        index++;
                        // A phase beyond the end of the pattern draws nothing.
                        if (index > (count - 1))
                        {
                            return;
                        }
                        sum += (float)Math.Abs(pattern[index]);
                    }
                    while (sum < distance);
                    if (pattern[index] >= 0.0)
                    {
                        this.AddHatchPoint(first, offset, length, dx, dy, points, ref elementIndex);
                    }
                    offset = sum - distance;
                    if (offset >= length)
                    {
                        offset = length;
                        if (pattern[index] >= 0.0)
                        {
                            this.AddHatchPoint(first, offset, length, dx, dy, points, ref elementIndex);
                        }
                        return;
                    }
                    // Emits a boundary only where the sign changes; on wrap-around the last entry
                    // is compared with the first.
                    if ((index == (count - 1)) || !((pattern[index] * pattern[index + 1]) > 0.0))
                    {
                        if ((index != (count - 1)) || !((pattern[index] * pattern[0]) > 0.0))
                        {
                            this.AddHatchPoint(first, offset, length, dx, dy, points, ref elementIndex);
                        }
                    }
                    // Finishes the first, partial pass through the pattern. A boundary beyond
                    // length is clipped to the segment end and ends the walk.
                    for (index++; index <= (count - 1); index++)
                    {
                        offset += Math.Abs(pattern[index]);
                        if (offset >= length)
                        {
                            offset = length;
                            if (pattern[index] >= 0.0)
                            {
                                this.AddHatchPoint(first, offset, length, dx, dy, points, ref elementIndex);
                            }
                            return;
                        }
                        if ((index == (count - 1)) || !((pattern[index] * pattern[index + 1]) > 0.0))
                        {
                            if ((index != (count - 1)) || !((pattern[index] * pattern[0]) > 0.0))
                            {
                                this.AddHatchPoint(first, offset, length, dx, dy, points, ref elementIndex);
                            }
                        }
                    }
                }
                else if (pattern[0] >= 0.0)
                {
                    // The start lies exactly on a pattern boundary, so a dash at entry 0 opens at
                    // offset 0.
                    this.AddHatchPoint(first, offset, length, dx, dy, points, ref elementIndex);
                }
                // Whole pattern passes from entry 0 until offset reaches length, within 1e-06; a
                // dash still open at that point is closed at the segment end.
                elementIndex = 0;
                while (true)
                {
                    offset += Math.Abs(pattern[elementIndex]);
                    if ((Math.Abs((double)(offset - length)) < 1E-06) || (offset > length))
                    {
                        offset = length;
                        if (pattern[elementIndex] >= 0.0)
                        {
                            this.AddHatchPoint(first, offset, length, dx, dy, points, ref elementIndex);
                        }
                        return;
                    }
                    if ((elementIndex == (count - 1)) || !((pattern[elementIndex] * pattern[elementIndex + 1]) > 0.0))
                    {
                        if ((elementIndex != (count - 1)) || !((pattern[elementIndex] * pattern[0]) > 0.0))
                        {
                            this.AddHatchPoint(first, offset, length, dx, dy, points, ref elementIndex);
                            // AddHatchPoint has already advanced elementIndex, so continue skips
                            // the second increment.
                            continue;
                        }
                    }
                    this.NextIndex(ref elementIndex);
                }
            }
        }

        /// <summary>
        /// Looks up a font by font name and text style in ap.FontCatalog.eab and, if one is found,
        /// passes the text and its SHX matrix to font.ebd together with polylines. kind becomes 2
        /// even when no font is found.
        /// </summary>
        private void BuildTextPolylines(CADText text, CADCollection<CADCollection<DPoint>> polylines, ref byte kind)
        {
            ap.ShxFont font = ap.FontCatalog.eab[text.FontName, text.TextStyle];
            CADMatrix shxMatrix = text.SHXMatrix;
            if (font != null)
            {
                font.ebd(text.UnicodeText, shxMatrix, polylines);
            }
            kind = 2;
        }

        /// <summary>
        /// Returns 1 when text.ews fills polylines for an SHX font. Otherwise it falls back to
        /// BuildTextPolylines and returns 2, so 0 is never returned.
        /// </summary>
        private byte BuildElementPolylines(CADConverter converter, CADText text, CADCollection<CADCollection<DPoint>> polylines, 
            CADMatrix matrix)
        {
            byte kind = 0;
            if (text.IsSHXFont)
            {
                text.ews(converter.SHXFonts, polylines, matrix, null);
                if (polylines.Count > 0)
                {
                    return 1;
                }
                this.BuildTextPolylines(text, polylines, ref kind);
                return kind;
            }
            this.BuildTextPolylines(text, polylines, ref kind);
            return kind;
        }

        /// <summary>
        /// Starts empty with Scale 1; Loaded must run after Elements is filled and before anything
        /// is drawn.
        /// </summary>
        public SGLines()
        {
            this.Elements = new CADCollection<LTypeElementStruct>();
            this.SimpleElements = new CADCollection<SimpleLTypeElementStruct>();
            this.Scale = 1.0;
            this.PatternLength = 0.0;
            this.IsUniform = false;
            this.maxSize = 0.0;
        }

        public CADCollection<LTypeElementStruct> Elements
        {
            get { return this.elements; }
            set { this.elements = value; }
        }

        public CADCollection<SimpleLTypeElementStruct> SimpleElements
        {
            get { return this.simpleElements; }
            set { this.simpleElements = value; }
        }

        public bool IsUniform
        {
            get { return this.isUniform; }
            set { this.isUniform = value; }
        }

        public double PatternLength
        {
            get { return this.patternLength; }
            set { this.patternLength = value; }
        }

        public double Scale
        {
            get { return this.scale; }
            set { this.scale = value; }
        }

        /// <summary>
        /// Set only by Loaded, Initialize and Assign.
        /// </summary>
        public double MaxSize
        {
            get { return this.maxSize; }
        }

        /// <summary>
        /// True when the first two built entries are a dot (zero) followed by a gap.
        /// </summary>
        public bool IsDotted
        {
            get
            {
                bool dotted = false;
                if (this.SimpleElements.Count > 1)
                {
                    dotted = (this.SimpleElements[0].Value == 0.0) && (this.SimpleElements[1].Value < 0.0);
                }
                return dotted;
            }
        }

        /// <summary>
        /// Zero or one raw entry counts as solid; HatchLine rejects that case.
        /// </summary>
        public bool IsSolid()
        {
            return (this.elements.Count <= 1);
        }

        /// <summary>
        /// DottedSingPts must be empty, and index is only reset to 0. aList is the pattern actually
        /// drawn; Elements only has to hold more than one entry.
        /// </summary>
        public void HatchLine(double[] aList, DPoint Pt1, DPoint Pt2, DPoint BasePt, 
            ArrayList DottedSingPts, ref int index)
        {
            if (this.IsSolid())
            {
                throw new Exception("sgLines.Line: ticks.Count <= 1");
            }
            index = 0;
            if (DottedSingPts.Count > 0)
            {
                throw new Exception("sgLines.Line: DottedSingPts.Count > 0");
            }
            this.HatchLineCore(aList, Pt1, Pt2, BasePt, DottedSingPts);
        }

        public void Add(LTypeElementStruct element)
        {
            this.Elements.Add(element);
        }

        /// <summary>
        /// Adds a plain entry of the given signed length with scale 1; Loaded must run again before
        /// drawing.
        /// </summary>
        public void AddTick(double value)
        {
            LTypeElementStruct item = new LTypeElementStruct(1.0) { Dash = value };
            this.Add(item);
        }

        /// <summary>
        /// Copies the settings and a clone of Elements but not SimpleElements, so Loaded must run
        /// on this instance before it draws the copied pattern.
        /// </summary>
        public void Assign(SGLines lines)
        {
            this.IsUniform = lines.IsUniform;
            this.PatternLength = lines.PatternLength;
            this.Scale = lines.Scale;
            this.maxSize = lines.maxSize;
            this.Elements.Clear();
            this.Elements = lines.Elements.Clone() as CADCollection<LTypeElementStruct>;
        }

        /// <summary>
        /// Replaces the raw entries with plain values; PatternLength and SimpleElements keep their
        /// old values until Loaded runs.
        /// </summary>
        public void Initialize(double[] part)
        {
            this.maxSize = 0.0;
            this.Elements.Clear();
            for (int i = 0; i < part.Length; i++)
            {
                LTypeElementStruct item = new LTypeElementStruct(1.0) { Dash = part[i] };
                this.Elements.Add(item);
            }
        }

        /// <summary>
        /// Dashes a polyline as one continuous path and carries the pattern phase across vertices,
        /// whereas Poly restarts the pattern on every edge. A closed input gets its first point
        /// appended, and zero-length segments are removed, so the caller's points collection is
        /// changed.
        /// </summary>
        public void Curve(CADCollection<DPoint> points, CADCollection<DPoint> dottedSingPts, bool closed)
        {
            if (closed && (points.Count > 1))
            {
                points.Add(points[0]);
            }
            bool tooLong = false;
            double totalLength = 0.0;
            int lengthIndex = 0;
            double ratio = 0.0;
            double segmentLength = 0.0;
            // Lengths are filled from the last segment backwards, so segment k is read as
            // lengths[points.Count - 2 - k]. Zero-length segments are removed from points during the same
            // pass.
            double[] lengths = new double[points.Count - 1];
            try
            {
                // Walks from the end so that RemoveAt never shifts points that are still to be
                // visited; point stays on the last kept vertex.
                DPoint point = points[points.Count - 1];
                DPoint next = new DPoint();
                int index = points.Count - 2;
                while (index >= 0)
                {
                    next = points[index];
                    segmentLength = Math.Sqrt((((next.X - point.X) * (next.X - point.X)) + ((next.Y - point.Y) *
                        (next.Y - point.Y))) + ((next.Z - point.Z) * (next.Z - point.Z)));
                    if (segmentLength == 0.0)
                    {
                        points.RemoveAt(index);
                    }
                    else
                    {
                        lengths[lengthIndex] = segmentLength;
                        totalLength += segmentLength;
                        lengthIndex++;
                        point = points[index];
                        // Any segment longer than 1000 patterns forces solid drawing.
                        tooLong = tooLong || (segmentLength > ((1000.0 * this.Scale) * this.PatternLength));
                    }
                    index--;
                }
                // All points coincided, so the curve becomes a single dot.
                if (points.Count < 2)
                {
                    dottedSingPts.Add(points[0]);
                    dottedSingPts.Add(points[0]);
                }
                else
                {
                    int patternCount = 0;
                    double startOffset = 0.0;
                    if (this.PatternLength > 0.0)
                    {
                        // Number of whole patterns at the current Scale.
                        patternCount = (int)(Math.Floor(totalLength / (this.Scale * this.PatternLength)));
                        // Closed curves stretch the pattern so that a whole number of patterns
                        // fills the loop exactly. Example: length 105, Scale 1 and PatternLength
                        // 10 give 10 patterns, ratio 1.05 and totalLength 100. Every segment
                        // length is later divided by ratio, so the walk runs in pattern units.
                        if (closed && (patternCount != 0))
                        {
                            ratio = totalLength / ((double)(patternCount * this.PatternLength));
                            totalLength = patternCount * this.PatternLength;
                        }
                        else
                        {
                            ratio = this.Scale;
                            totalLength /= ratio;
                        }
                        startOffset = this.GetStartOffset(totalLength, (double)patternCount);
                    }
                    else
                    {
                        ratio = this.Scale;
                        startOffset = 0.0;
                        patternCount = 0;
                        totalLength = 0.0;
                    }
                    // Solid output: a dotted pattern with no whole repeat gives dots at both ends;
                    // otherwise each segment becomes one pair.
                    if ((this.DrawAsSolid(totalLength, patternCount) || tooLong) || (patternCount > 0xfa000))
                    {
                        if ((this.IsDotted && (patternCount == 0)) && (points.Count > 0))
                        {
                            dottedSingPts.Add(points[0]);
                            dottedSingPts.Add(points[0]);
                            dottedSingPts.Add(points[points.Count - 1]);
                            dottedSingPts.Add(points[points.Count - 1]);
                        }
                        else
                        {
                            index = 0;
                            while (index < (points.Count - 1))
                            {
                                dottedSingPts.Add(points[index]);
                                dottedSingPts.Add(points[index + 1]);
                                index++;
                            }
                        }
                    }
                    else
                    {
                        // Walk state: position is the distance along the current segment in
                        // pattern units, passed is the length of finished segments, segment is the
                        // current segment index, and patternIndex counts completed passes through
                        // the pattern.
                        int elementIndex = 0;
                        bool firstElement = true;
                        point = points[0];
                        next = points[1];
                        // Divided by ratio so that segment lengths are in the same units as the
                        // pattern values.
                        segmentLength = lengths[points.Count - 2] / ratio;
                        DPoint direction = new DPoint(next.X - point.X, next.Y - ((double)point.Y), next.Z -
                            point.Z);
                        double position = 0.0;
                        double passed = 0.0;
                        int patternIndex = 0;
                        int segment = 0;
                        while (true)
                        {
                            // The solid check above guarantees at least one entry. The entries
                            // cycle until the return inside the dash branch.
                            SimpleLTypeElementStruct element = this.SimpleElements[elementIndex];
                            switch (element.ComplexType)
                            {
                                case 0:
                                    if (element.Value == 0.0)
                                    {
                                        // Once all whole patterns are used, the dot goes on the
                                        // last point.
                                        if (patternIndex == patternCount)
                                        {
                                            point = points[points.Count - 1];
                                            position = 0.0;
                                            passed = totalLength;
                                        }
                                        this.AddPointAlong(dottedSingPts, point, direction, position / segmentLength);
                                        this.AddPointAlong(dottedSingPts, point, direction, position / segmentLength);
                                    }
                                    else
                                    {
                                        double step = 0.0;
                                        if (element.Value > 0.0)
                                        {
                                            // The first dash takes its length from startOffset
                                            // instead of its own value.
                                            step = element.Value * Convert.ToInt32(!firstElement);
                                            this.AddPointAlong(dottedSingPts, point, direction, position / segmentLength);
                                        }
                                        else
                                        {
                                            step = Math.Abs(element.Value);
                                        }
                                        position += step + (startOffset * Convert.ToInt32(firstElement));
                                        // At a vertex, a dash that is open is closed at the
                                        // segment end and reopened at the same point before the
                                        // walk moves to the next segment. In the final pass, where
                                        // patternIndex equals patternCount, the loop runs through
                                        // every remaining segment, so the last piece extends to
                                        // the end of the curve.
                                        while ((position >= segmentLength) || (patternIndex == patternCount))
                                        {
                                            if (element.Value > 0.0)
                                            {
                                                this.AddPointAlong(dottedSingPts, point, direction, 1.0);
                                            }
                                            passed += segmentLength;
                                            // The only exit from the walk: either the whole length
                                            // is used up or the last segment is reached.
                                            if ((passed >= totalLength) || (segment >= (points.Count - 2)))
                                            {
                                                return;
                                            }
                                            if (element.Value > 0.0)
                                            {
                                                this.AddPointAlong(dottedSingPts, point, direction, 1.0);
                                            }
                                            position -= segmentLength;
                                            segment++;
                                            point = points[segment];
                                            next = points[segment + 1];
                                            segmentLength = lengths[(points.Count - 2) - segment] / ratio;
                                            direction = new DPoint(next.X - point.X, next.Y - ((double)point.Y), next.Z -
                                                point.Z);
                                        }
                                        // Closes a dash that ends inside the current segment.
                                        if ((element.Value > 0.0) && (segmentLength != 0.0))
                                        {
                                            this.AddPointAlong(dottedSingPts, point, direction, position / segmentLength);
                                        }
                                        firstElement = false;
                                    }
                                    break;

                                case 1:
                                case 5:
                                case 2:
                                case 6:
                                    // Places a shape or text at the current point; these entries
                                    // do not advance position.
                                    this.AddComplexElement(dottedSingPts, element.Points, point, direction, position /
                                        segmentLength, (element.ComplexType & 4) != 0);
                                    break;
                            }
                            // Wrapping back to entry 0 counts one completed pass through the
                            // pattern.
                            elementIndex++;
                            if (elementIndex > (this.SimpleElements.Count - 1))
                            {
                                elementIndex = 0;
                                patternIndex++;
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Dashes a single segment, laying the pattern from p1. position is in pattern units, so
        /// position / length is the fraction of the way to p2.
        /// </summary>
        public void Line(DPoint p1, DPoint p2, CADCollection<DPoint> dottedSignPts)
        {
            DPoint direction = new DPoint(p2.X - p1.X, p2.Y - ((double)p1.Y), p2.Z - p1.Z);
            double length = 0.0;
            int patternCount = 0;
            if (this.PatternLength > 0.0)
            {
                // Dividing by Scale converts the segment length to pattern units.
                length = Math.Sqrt(((direction.X * direction.X) + (direction.Y * direction.Y)) + (direction.Z * direction.Z)) /
                    this.Scale;
                patternCount = (int)Math.Floor(length / this.PatternLength);
            }
            else
            {
                patternCount = 0;
                length = 0.0;
            }
            // Solid output is the pair (p1, p2). For a dotted pattern with no whole repeat, the
            // four additions interleave to give the dot pairs (p1, p1) and (p2, p2) instead.
            if (this.DrawAsSolid(length, patternCount))
            {
                this.AddPointAlong(dottedSignPts, p1, direction, 0.0);
                if (this.IsDotted && (patternCount == 0))
                {
                    this.AddPointAlong(dottedSignPts, p1, direction, 0.0);
                    this.AddPointAlong(dottedSignPts, p1, direction, 1.0);
                }
                this.AddPointAlong(dottedSignPts, p1, direction, 1.0);
            }
            else
            {
                double position = 0.0;
                int elementIndex = 0;
                int patternIndex = 0;
                double startOffset = this.GetStartOffset(length, (double)patternCount);
                while (true)
                {
                    // The solid check guarantees at least one entry here.
                    SimpleLTypeElementStruct element = this.SimpleElements[elementIndex];
                    if (element.ComplexType == 0)
                    {
                        if (element.Value > 0.0)
                        {
                            this.AddPointAlong(dottedSignPts, p1, direction, position / length);
                            // In whole passes each dash takes its own length, except the first,
                            // which takes startOffset because position is still 0; in the last,
                            // partial pass the dash runs to p2.
                            if (patternIndex < patternCount)
                            {
                                position += (element.Value * Convert.ToInt32(0.0 != position)) + 
                                    (startOffset * Convert.ToInt32(0.0 == position));
                            }
                            else
                            {
                                position = length;
                            }
                            this.AddPointAlong(dottedSignPts, p1, direction, position / length);
                        }
                        else if (element.Value == 0.0)
                        {
                            // In the last pass the dot is placed on p2.
                            if (patternIndex == patternCount)
                            {
                                position = length;
                            }
                            this.AddPointAlong(dottedSignPts, p1, direction, position / length);
                            this.AddPointAlong(dottedSignPts, p1, direction, position / length);
                        }
                        else
                        {
                            position += Math.Abs(element.Value) + (startOffset * Convert.ToInt32(0.0 == position));
                        }
                    }
                    else if (((element.ComplexType == 1) || (element.ComplexType == 5)) || ((element.ComplexType == 2) ||
                        (element.ComplexType == 6)))
                    {
                        this.AddComplexElement(dottedSignPts, element.Points, p1, direction, position / length, (element.ComplexType & 4) != 0);
                    }
                    // The walk stops once position reaches the end; a gap can end it as well.
                    if (position >= length)
                    {
                        return;
                    }
                    elementIndex++;
                    if (elementIndex >= this.SimpleElements.Count)
                    {
                        elementIndex = 0;
                        patternIndex++;
                    }
                }
            }
        }

        /// <summary>
        /// Dashes each edge separately, so the pattern restarts at every vertex. Repeated points
        /// are skipped except on the first edge, and a closing edge back to points[0] is added when
        /// closed is true and the two ends differ.
        /// </summary>
        public void Poly(CADCollection<DPoint> points, CADCollection<DPoint> dottedSignPts, bool closed)
        {
            for (int i = 0; i < (points.Count - 1); i++)
            {
                if ((i == 0) || (points[i] != points[i + 1]))
                {
                    this.Line(points[i], points[i + 1], dottedSignPts);
                }
            }
            if (((closed && (points.Count > 1)) && (points[points.Count - 1] != points[0])))
            {
                this.Line(points[points.Count - 1], points[0], dottedSignPts);
            }
        }

        /// <summary>
        /// Rebuilds SimpleElements from Elements and recomputes PatternLength and MaxSize. It must
        /// run after the entries change and before Line, Poly or Curve is called.
        /// </summary>
        public void Loaded(CADConverter AConverter)
        {
            this.PatternLength = 0.0;
            this.maxSize = 0.0;
            this.SimpleElements.Clear();
            int count = this.Elements.Count;
            for (int i = 0; i < count; i++)
            {
                LTypeElementStruct element = this.Elements[i];
                if (element != null)
                {
                    SimpleLTypeElementStruct item = new SimpleLTypeElementStruct(1.0);
                    item.Value = element.Dash;
                    // Complex entries also add their dash length to the pattern.
                    this.PatternLength += Math.Abs(element.Dash);
                    this.maxSize += Math.Abs(element.Dash);
                    CADText text = null;
                    // Bit 2 makes a text entry; bit 4 makes a shape entry, but only when a Style
                    // is set. All other entries stay plain values.
                    if ((element.ComplexType & 2) != 0)
                    {
                        text = new CADText();
                    }
                    else if (((element.ComplexType & 4) != 0) && (element.Style != null))
                    {
                        text = new CADShape();
                    }
                    if (text != null)
                    {
                        // A complex entry with a nonzero dash first adds that dash, then its shape
                        // or text after it.
                        if (element.Dash != 0.0)
                        {
                            this.SimpleElements.Add(item);
                        }
                        text.Point = new DPoint(element.XOffset, element.YOffset, 0.0);
                        text.Height = element.Scale;
                        text.Rotation = (float)element.Rotation;
                        text.Text = element.Text;
                        if (text is CADShape)
                        {
                            ((CADShape)text).ShapeNumber = element.ShapeNumber;
                        }
                        text.Style = element.Style;
                        if (AConverter != null)
                        {
                            AConverter.Loads(text);
                        }
                        byte kind = 0;
                        CADCollection<CADCollection<DPoint>> polylines = new CADCollection<CADCollection<DPoint>>();
                        if (!DRect.IsBadRect(text.Box))
                        {
                            DRect box = text.Box;
                            this.maxSize += Math.Abs((double)(box.TopLeft.X - box.BottomRight.X));
                            this.maxSize += Math.Abs((double)(box.TopLeft.Y - box.BottomRight.Y));
                            kind = this.BuildElementPolylines(AConverter, text, polylines, null);
                        }
                        // kind is 0 only when the text box is BadRect. The entry then adds no
                        // shape, but a dash already added above stays.
                        if (kind == 0)
                        {
                            polylines.Clear();
                            continue;
                        }
                        item = new SimpleLTypeElementStruct(1.0);
                        item.ComplexType = kind;
                        item.Points = polylines;
                        // For complex entries Value holds the rotation, and Line and Curve do not
                        // move position for them.
                        item.Value = element.Rotation;
                        // Bit 1 marks a fixed orientation. It is stored as bit 4, which makes
                        // AddComplexElement skip rotating the shape with the line.
                        if ((element.ComplexType & 1) != 0)
                        {
                            item.ComplexType |= 4;
                        }
                    }
                    this.SimpleElements.Add(item);
                }
            }
            // A pattern with a total length of 0 is cleared, which makes DrawAsSolid return true.
            if (this.PatternLength == 0.0)
            {
                this.SimpleElements.Clear();
            }
        }

        /// <summary>
        /// Both collections are null afterwards, so the instance cannot be drawn with again.
        /// </summary>
        public void Dispose()
        {
            CADConst.DisposeObject(this.elements);
            CADConst.DisposeObject(this.simpleElements);
            this.elements = null;
            this.simpleElements = null;
        }
    }

    /// <summary>
    /// One built drawing entry. For ComplexType 0, Value is a dash (positive), a gap (negative) or
    /// a dot (zero). For types 1, 2, 5 and 6, Points holds polylines drawn at the current position,
    /// and bit 4 keeps them from rotating.
    /// </summary>
    public class SimpleLTypeElementStruct : IDisposable
    {
        public byte ComplexType;
        public double Value;
        public CADCollection<CADCollection<DPoint>> Points;

        /// <summary>
        /// The argument is stored directly as Value; Points starts empty.
        /// </summary>
        public SimpleLTypeElementStruct (double value)
        {
            this.Points = new CADCollection<CADCollection<DPoint>>();
            this.Value = value;
            this.ComplexType = 0;
        }

        public void Dispose()
        {
            CADConst.DisposeObject(this.Points);
            this.Points = null;
        }
	}

    /// <summary>
    /// One raw pattern entry; Loaded reads the ComplexType bits as 2 for text, 4 for a shape that
    /// has a Style, and 1 for fixed orientation.
    /// </summary>
    [Serializable]
    public class LTypeElementStruct : IDisposable
    {
        public CADImport.CADStyle Style;
        public ulong StyleHandle;
        public byte ComplexType;
        public double Dash;
        public double Scale;
        public double Rotation;
        public double XOffset;
        public double YOffset;
        public string Text;
        public ushort ShapeNumber;

        /// <summary>
        /// Scale defaults to 1; a zero or negative argument is ignored.
        /// </summary>
        public LTypeElementStruct(double scale)
        {
            this.ComplexType = 0;
            this.Dash = 0.0;
            this.Scale = 1.0;
            if (scale > 0.0)
            {
                this.Scale = scale;
            }
            this.Rotation = 0.0;
            this.XOffset = 0.0;
            this.YOffset = 0.0;
            this.Text = string.Empty;
            this.ShapeNumber = 0;
            this.Style = null;
        }

        /// <summary>
        /// Only drops the Style reference.
        /// </summary>
        public void Dispose()
        {
            this.Style = null;
        }
    }
}
