// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 068 LogoInfomation's cut list (下料表) reads off a bar beyond its curves: its hooks and its shape.
// - A hook type carries 弯钩角度 (its angle) and 延伸乘数 (the straight extension after the bend, in bar diameters).
// - A bar carries 起点的弯钩 / 终点的弯钩 (the hook type of its start and end, shown by the type's name, 无 for none), the
//   angles of those hooks (起点弯钩角度 / 末端弯钩角度, under the built-in ids the program reads them by; 0 for none) and
//   间距 (its layout's spacing); its 造型 (shape) is shown by the shape's name.
// - A bar made from a shape takes the shape's curves (drawn in the shape's own plane: x along, y across) into its host:
//   from the host's location (a location line: its start, x along the line; a location point: the point, x turned by the
//   host's rotation; else the corner of the host's box, x along X), y up (y along Y for a host without a location, a
//   floor), the bar's normal x × y; an offset in that frame moves the curves off the host's line (cover).
// Hooks add no curves and no length to the bar's centre line (GetCenterlineCurves, 钢筋长度): the program works a hook's
// length out itself from the hook type.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB.Structure
{
    public partial class RebarHookType
    {
        /// <summary>Binds 弯钩角度 (the hook's angle) and 延伸乘数 (its extension, in bar diameters).</summary>
        internal void LoadHook(double angle, double multiplier)
        {
            AddParameter("弯钩角度", StorageType.Double, ParameterType.Angle, angle);
            AddParameter("延伸乘数", StorageType.Double, ParameterType.Number, multiplier);
        }
        internal double HookAngle => LookupParameter("弯钩角度")?.AsDouble() ?? 0;
    }

    public partial class Rebar
    {
        /// <summary>The built-in ids under which the program reads the angles of the start and end hooks.</summary>
        internal const BuiltInParameter StartHookAngle = (BuiltInParameter)(-1017006), EndHookAngle = (BuiltInParameter)(-1017008);

        /// <summary>The hooks' parameters and the spacing (called from BindParameters).</summary>
        internal void BindHookParameters()
        {
            RebarHookType Hook(int end) => Document?.GetElement(HookTypeIds[end]) as RebarHookType;
            for (var end = 0; end < 2; end++)
            {
                var i = end;
                var id = Params.Add(new Parameter(this, i == 0 ? "起点的弯钩" : "终点的弯钩", i == 0 ? BuiltInParameter.REBAR_ELEM_HOOK_START_TYPE : BuiltInParameter.REBAR_ELEM_HOOK_END_TYPE,
                    StorageType.ElementId, ParameterType.Invalid, null, false, () => HookTypeIds[i], v => HookTypeIds[i] = (ElementId)v));
                id.ValueText = () => Hook(i)?.Name ?? "无";
                Params.Add(new Parameter(this, i == 0 ? "起点弯钩角度" : "末端弯钩角度", i == 0 ? StartHookAngle : EndHookAngle,
                    StorageType.Double, ParameterType.Angle, null, true, () => Hook(i)?.HookAngle ?? 0.0));
            }
            Params.Add(new Parameter(this, "间距", BuiltInParameter.INVALID, StorageType.Double, ParameterType.Length, null, true, () => Spacing));
            LookupParameter("造型").ValueText = () => (Document?.GetElement(RebarShapeId) as RebarShape)?.Name ?? "无";
        }

        /// <summary>The bar's style as the model file names it (0 standard, 1 stirrup or tie).</summary>
        internal void LoadStyle(RebarStyle style) => LookupParameter("样式").Load((int)style);

        /// <summary>Sets the hooks while a model file is read.</summary>
        internal void LoadHooks(ElementId start, ElementId end) { HookTypeIds[0] = start; HookTypeIds[1] = end; }

        /// <summary>Sets the layout while a model file is read.</summary>
        internal void LoadLayout(int count, double spacing)
        {
            if (count > 1) { Layout = RebarLayoutRule.NumberWithSpacing; Count = count; Spacing = spacing; }
        }

        /// <summary>Sets the centre line while a model file is read.</summary>
        internal void LoadCurves(IEnumerable<Curve> curves, XYZ normal) { Curves = curves.ToList(); _normal = normal.Normalize(); }

        /// <summary>The shape's curves placed in the host (see the top of this file), moved by the offset.</summary>
        internal void PlaceShape(RebarShape shape, Element host, XYZ offset)
        {
            XYZ origin, x, y = XYZ.BasisZ;
            if (host.Location is LocationCurve lc)
            {
                origin = lc.Curve.GetEndPoint(0);
                var d = lc.Curve.GetEndPoint(1) - origin;
                x = new XYZ(d.X, d.Y, 0).Normalize();
            }
            else if (host.Location is LocationPoint lp)
            {
                origin = lp.Point;
                x = new XYZ(Math.Cos(lp.Rotation), Math.Sin(lp.Rotation), 0);
            }
            else
            {
                origin = host.get_BoundingBox(null)?.Min ?? XYZ.Zero;
                x = XYZ.BasisX; y = XYZ.BasisY;
            }
            var n = x.CrossProduct(y).Normalize();
            XYZ Map(XYZ p) => origin + x * (p.X + offset.X) + y * (p.Y + offset.Y) + n * (p.Z + offset.Z);
            LoadCurves(shape.BrowserCurves.Select(c => c is Arc ? (Curve)Arc.Create(Map(c.GetEndPoint(0)), Map(c.GetEndPoint(1)), Map(c.Evaluate(0.5, true)))
                                                                : Line.CreateBound(Map(c.GetEndPoint(0)), Map(c.GetEndPoint(1)))), n);
        }
    }

    public partial class RebarShape
    {
        /// <summary>Sets the shape's curves and its default hooks while a model file is read.</summary>
        internal void LoadShape(IEnumerable<Curve> curves, int startAngle, int endAngle, RebarHookOrientation startSide, RebarHookOrientation endSide)
        {
            BrowserCurves.Clear(); BrowserCurves.AddRange(curves);
            DefaultHookAngles[0] = startAngle; DefaultHookAngles[1] = endAngle;
            DefaultHooks[0] = startSide; DefaultHooks[1] = endSide;
        }
    }
}
