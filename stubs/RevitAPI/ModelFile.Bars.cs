// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// The model file's bars, with their types, hooks and shapes (068 LogoInfomation's tags and cut lists read them; see
// DB/Structure.HooksAndShapes.cs for what a bar reads off them). Read in file order: a bar comes after its type, hooks, shape
// and host. Saved back in the same form.
//
//   <RebarBarType id="40" name="16 HRB400" diameter="16"/>        a bar type (its bend diameters, 标准弯钩弯曲直径 and
//                                                                  镫筋/ 箍筋直径, as <Param type="Length">)
//   <RebarHookType id="41" name="标准 - 90 度" angle="90" multiplier="12"/>   a hook: its angle (degrees) and its straight
//                                                                  extension in bar diameters
//   <RebarShape id="42" name="33" startHookAngle="0" endHookAngle="0" startHookOrientation="Left" endHookOrientation="Left">
//     CURVE ... </RebarShape>                                      its centre line in its own plane (x along, y across)
//   <Rebar id="43" type="40" shape="42" host="5" at="0,50,0" style="Standard" startHook="41" endHook="-1"
//          count="4" spacing="100"/>                               a bar of the shape in the host, moved by at (x, y in
//                                                                  the shape's plane, z along the bar's normal); count
//                                                                  bars at the spacing along the normal; style Standard
//                                                                  or StirrupTie; hooks -1 or left out for none
//   <Rebar id="44" type="40" host="5" normal="0,1,0"> CURVE ... </Rebar>   a bar whose centre line is given (a saved bar
//                                                                  is written so, with its shape if it has one)
// A bar's own texts (钢筋编号, 注释, 标记) are <Param type="Text">.
using System.Linq;
using System.Xml.Linq;
using Autodesk.Revit.DB.Structure;

namespace Autodesk.Revit.DB
{
    internal static partial class ModelFile
    {
        /// <summary>The element of a tag read here; null for a tag that is not.</summary>
        private static Element ReadBars(Document doc, XElement x)
        {
            switch (x.Name.LocalName)
            {
                case "RebarBarType":
                    var bt = new RebarBarType();
                    bt.LoadDiameter(Len(x, "diameter"));
                    return bt;
                case "RebarHookType":
                    var hook = new RebarHookType();
                    hook.LoadHook(Deg(x, "angle"), x.Attribute("multiplier") == null ? 0 : double.Parse((string)x.Attribute("multiplier"), Inv));
                    return hook;
                case "RebarShape":
                    var shape = new RebarShape();
                    shape.LoadShape(Curves(x), (int?)x.Attribute("startHookAngle") ?? 0, (int?)x.Attribute("endHookAngle") ?? 0,
                        Side(x, "startHookOrientation"), Side(x, "endHookOrientation"));
                    return shape;
                case "Rebar":
                    var bar = new Rebar { HostId = Id(x, "host") };
                    bar.LoadTypeId(Id(x, "type"));
                    bar.LoadHooks(Id(x, "startHook"), Id(x, "endHook"));
                    bar.LoadStyle(x.Attribute("style") == null ? RebarStyle.Standard : (RebarStyle)System.Enum.Parse(typeof(RebarStyle), (string)x.Attribute("style")));
                    var host = doc.GetElement(bar.HostId) ?? throw new Exceptions.InvalidOperationException("The bar's host comes after it: " + (string)x.Attribute("id"));
                    var barShape = doc.GetElement(Id(x, "shape")) as RebarShape;
                    if (Curves(x).Count > 0) bar.LoadCurves(Curves(x), x.Attribute("normal") == null ? XYZ.BasisZ : Point(x, "normal"));
                    else bar.PlaceShape(barShape ?? throw new Exceptions.InvalidOperationException("The bar has neither curves nor a shape read before it: " + (string)x.Attribute("id")),
                                        host, Point(x, "at"));
                    if (barShape != null) bar.LoadShapeId(barShape.Id);
                    bar.LoadLayout((int?)x.Attribute("count") ?? 1, Len(x, "spacing"));
                    return bar;
                default: return null;
            }
        }

        private static RebarHookOrientation Side(XElement x, string name) =>
            x.Attribute(name) == null ? RebarHookOrientation.Left : (RebarHookOrientation)System.Enum.Parse(typeof(RebarHookOrientation), (string)x.Attribute(name));

        /// <summary>The element written here; null for one that is not of these kinds.</summary>
        private static XElement WriteBars(Element e)
        {
            XElement x;
            switch (e)
            {
                case RebarBarType bt: x = Common(new XElement("RebarBarType", A("diameter", bt.BarDiameter)), e); break;
                case RebarHookType h:
                    x = Common(new XElement("RebarHookType", D("angle", h.HookAngle),
                        new XAttribute("multiplier", Num(h.LookupParameter("延伸乘数")?.AsDouble() ?? 0))), e);
                    x.Elements("Param").Where(p => (string)p.Attribute("name") == "弯钩角度" || (string)p.Attribute("name") == "延伸乘数").Remove();
                    return x;
                case RebarShape s:
                    return Common(new XElement("RebarShape", new XAttribute("startHookAngle", s.GetDefaultHookAngle(0)), new XAttribute("endHookAngle", s.GetDefaultHookAngle(1)),
                        new XAttribute("startHookOrientation", s.GetDefaultHookOrientation(0)), new XAttribute("endHookOrientation", s.GetDefaultHookOrientation(1)),
                        s.BrowserCurves.Select(CurveElement)), e);
                case Rebar r:
                    x = Common(new XElement("Rebar", I("type", r.GetTypeId()), I("shape", r.RebarShapeId), I("host", r.GetHostId()),
                        new XAttribute("style", r.LookupParameter("样式").AsInteger() == 1 ? RebarStyle.StirrupTie : RebarStyle.Standard),
                        I("startHook", r.GetHookTypeId(0)), I("endHook", r.GetHookTypeId(1)),
                        new XAttribute("count", r.NumberOfBarPositions), A("spacing", r.Spacing),
                        new XAttribute("normal", Num(r.Normal.X) + "," + Num(r.Normal.Y) + "," + Num(r.Normal.Z)),
                        r.GetCenterlineCurves(false, false, false, Structure.MultiplanarOption.IncludeAllMultiplanarCurves).Select(CurveElement)), e);
                    break;
                default: return null;
            }
            // what the element shows of its own state is written above, or follows from it
            x.Elements("Param").Where(p => (string)p.Attribute("name") == "样式" || e.LookupParameter((string)p.Attribute("name"))?.IsReadOnly == true).Remove();
            return x;
        }
    }
}

namespace Autodesk.Revit.DB.Structure
{
    public partial class RebarBarType
    {
        /// <summary>Sets the diameter while a model file is read.</summary>
        internal void LoadDiameter(double diameter) => _diameter = diameter;
    }

    public partial class Rebar
    {
        /// <summary>Sets the shape while a model file is read.</summary>
        internal void LoadShapeId(ElementId id) => _shapeId = id;
    }
}
