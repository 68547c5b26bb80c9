// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 069 CADIntoLibIxreVik's MEP conversions call: conduits drawn from a CAD drawing (PipePreviewFrm), and the size
// parameters of the runs they make under the names the host's Chinese interface shows (a pipe's 直径, a conduit's
// 直径(公称尺寸), a duct's 宽度 and 高度), each showing the run's size (set through it, the run takes the new size); and the project
// parameters bound to the run's category (an instance binding: 立管转化's 管道编号), which a new run carries empty.
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class MEPCurve
    {
        /// <summary>Adds the size parameters of the run's kind under their shown names, and the parameters that the
        /// document binds to instances of the run's category.</summary>
        internal void BindShownSizeNames(Document document)
        {
            foreach (var bound in document.ParameterBindings.Items)
                if (bound.Value is InstanceBinding ib && ib.Categories.Items.Any(c => c.BuiltIn == Category?.BuiltIn) && Params.Find(bound.Key.Name) == null)
                {
                    var type = bound.Key.ParameterType;
                    var storage = type == ParameterType.Text ? StorageType.String
                                : type == ParameterType.Integer || type == ParameterType.YesNo ? StorageType.Integer : StorageType.Double;
                    Params.Add(new Parameter(this, bound.Key.Name, BuiltInParameter.INVALID, storage, type,
                        storage == StorageType.String ? (object)"" : storage == StorageType.Integer ? (object)0 : 0.0));
                }
            Parameter Size(string name, BuiltInParameter bip, System.Func<object> get, System.Action<object> set) =>
                Params.Find(name) ?? Params.Add(new Parameter(this, name, bip, StorageType.Double, ParameterType.Length, 0.0, false, get, set));
            if (this is Plumbing.Pipe)
                Size("直径", BuiltInParameter.RBS_PIPE_DIAMETER_PARAM, () => Diameter, v => Diameter = (double)v);
            else if (this is Electrical.Conduit)
                Size("直径(公称尺寸)", BuiltInParameter.INVALID, () => Diameter, v => Diameter = (double)v);
            else if (this is Mechanical.Duct)
            {
                Size("宽度", BuiltInParameter.INVALID, () => Width, v => Width = (double)v);
                Size("高度", BuiltInParameter.INVALID, () => Height, v => Height = (double)v);
            }
        }
    }
}

namespace Autodesk.Revit.DB.Electrical
{
    public partial class Conduit
    {
        /// <summary>A new conduit between the points on the level, of the conduit type.</summary>
        public static Conduit Create(Document document, ElementId conduitType, XYZ startPoint, XYZ endPoint, ElementId levelId)
        {
            var conduit = new Conduit(Line.CreateBound(startPoint, endPoint));
            conduit.LoadTypeId(conduitType);
            conduit.LoadLevel(levelId);
            conduit.BindShownSizeNames(document);
            return document.Add(conduit);
        }
    }
}

namespace Autodesk.Revit.DB.Mechanical
{
    public partial class Duct
    {
        /// <summary>The duct's type.</summary>
        public DuctType DuctType => Document?.GetElement(GetTypeId()) as DuctType;
        /// <summary>The duct's location line.</summary>
        public Line LocationLine => ((LocationCurve)Location).Curve as Line;
    }

    public static partial class MechanicalUtils
    {
        /// <summary>Joins the air terminal to the duct: the terminal must stand over the duct's line, within its
        /// length (its point projected on the line in plan); the host refuses otherwise.</summary>
        public static bool ConnectAirTerminalOnDuct(Document document, ElementId airTerminalId, ElementId ductId)
        {
            var terminal = document.GetElement(airTerminalId) as FamilyInstance;
            var duct = document.GetElement(ductId) as Duct;
            if (terminal == null || duct == null) throw new Exceptions.ArgumentException("The elements are not an air terminal and a duct.");
            var line = duct.LocationLine;
            var at = ((LocationPoint)terminal.Location).Point;
            var a = line.GetEndPoint(0); var d = line.GetEndPoint(1) - a;
            var flat = new XYZ(d.X, d.Y, 0);
            var t = flat.IsZeroLength() ? -1 : new XYZ(at.X - a.X, at.Y - a.Y, 0).DotProduct(flat) / flat.DotProduct(flat);
            if (t < 0 || t > 1) throw new Exceptions.InvalidOperationException("The air terminal is not over the duct.");
            terminal.HostId = ductId;
            return true;
        }
    }
}

namespace Autodesk.Revit.Creation
{
    using Autodesk.Revit.DB;

    public partial class Document
    {
        /// <summary>An instance on the face, at the point, its X along the direction (a zero direction leaves it
        /// unturned).</summary>
        public FamilyInstance NewFamilyInstance(Face face, XYZ location, XYZ referenceDirection, FamilySymbol symbol)
        {
            if (face == null) throw new Exceptions.ArgumentNullException("face");
            return NewFamilyInstance(face.Reference, location, referenceDirection, symbol);
        }
    }
}
