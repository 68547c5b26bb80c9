// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Runs (pipes, ducts, conduits, cable trays) on a location line, with a connector at each end; fittings that join
// them. A round run's body is its diameter swept along the line (as a 16-sided prism), a rectangular one its
// width x height.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public enum ConnectorProfileType { Invalid = -1, Round = 0, Rectangular = 1, Oval = 2 }

    /// <summary>One end of a run or one port of a fitting; knows the connectors it is joined to.</summary>
    public partial class Connector
    {
        internal readonly List<Connector> Links = new List<Connector>();
        private readonly Func<XYZ> _origin;
        internal Connector(Element owner, int id, Func<XYZ> origin, ConnectorProfileType shape) { Owner = owner; Id = id; _origin = origin; Shape = shape; }

        public Element Owner { get; }
        public int Id { get; }
        public XYZ Origin => _origin();
        public ConnectorProfileType Shape { get; }
        public bool IsConnected => Links.Count > 0;
        public ConnectorSet AllRefs { get { var s = new ConnectorSet(); foreach (var c in Links) s.Insert(c); return s; } }

        public void ConnectTo(Connector connector)
        {
            if (connector == null || connector == this || Links.Contains(connector)) throw new Exceptions.InvalidOperationException("The connectors cannot be joined.");
            Owner.Document.Journal(() => { Links.Remove(connector); connector.Links.Remove(this); });
            Links.Add(connector); connector.Links.Add(this);
        }

        public void DisconnectFrom(Connector connector)
        {
            if (!Links.Contains(connector)) throw new Exceptions.InvalidOperationException("The connectors are not joined.");
            Owner.Document.Journal(() => { Links.Add(connector); connector.Links.Add(this); });
            Links.Remove(connector); connector.Links.Remove(this);
        }
    }

    public partial class ConnectorSet : IEnumerable
    {
        internal readonly List<Connector> Items = new List<Connector>();
        public void Insert(Connector item) { if (!Items.Contains(item)) Items.Add(item); }
        public int Size => Items.Count;
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    public partial class ConnectorManager
    {
        internal readonly List<Connector> List = new List<Connector>();
        internal ConnectorManager(Element owner) { Owner = owner; }
        public Element Owner { get; }
        public ConnectorSet Connectors { get { var s = new ConnectorSet(); foreach (var c in List) s.Insert(c); return s; } }
    }

    /// <summary>A run along a line. Round runs have a diameter, rectangular ones a width and height.</summary>
    public partial class MEPCurve : HostObject
    {
        internal MEPCurve(BuiltInCategory category, Line line, ConnectorProfileType shape) : base(category)
        {
            Location = new LocationCurve(line) { Owner = this };
            Shape = shape;
            ConnectorManager = new ConnectorManager(this);
            ConnectorManager.List.Add(new Connector(this, 0, () => ((LocationCurve)Location).Curve.GetEndPoint(0), shape));
            ConnectorManager.List.Add(new Connector(this, 1, () => ((LocationCurve)Location).Curve.GetEndPoint(1), shape));
            BindParameters();
        }
        internal ConnectorProfileType Shape;
        private double _diameter, _width, _height;
        public ConnectorManager ConnectorManager { get; private set; }
        public double Diameter { get => _diameter; set { var o = _diameter; Document?.Journal(() => _diameter = o); _diameter = value; } }
        public double Width { get => _width; set { var o = _width; Document?.Journal(() => _width = o); _width = value; } }
        public double Height { get => _height; set { var o = _height; Document?.Journal(() => _height = o); _height = value; } }
        internal void LoadSize(double diameter, double width, double height) { _diameter = diameter; _width = width; _height = height; }
        private ElementId _levelId = ElementId.InvalidElementId;
        public override ElementId LevelId => _levelId;
        internal void LoadLevel(ElementId id) => _levelId = id;

        /// <summary>A copy has its own, unjoined connectors.</summary>
        internal override void CopyStateFrom(Element source)
        {
            base.CopyStateFrom(source);
            ConnectorManager = new ConnectorManager(this);
            ConnectorManager.List.Add(new Connector(this, 0, () => ((LocationCurve)Location).Curve.GetEndPoint(0), Shape));
            ConnectorManager.List.Add(new Connector(this, 1, () => ((LocationCurve)Location).Curve.GetEndPoint(1), Shape));
        }

        internal override IEnumerable<GeometryObject> BuildGeometry()
        {
            if (!(((LocationCurve)Location).Curve is Line line)) yield break;
            var a = line.GetEndPoint(0);
            var d = line.Direction;
            var u = (Math.Abs(d.Z) > 0.9 ? XYZ.BasisX : XYZ.BasisZ).CrossProduct(d).Normalize();
            var v = d.CrossProduct(u).Normalize();
            List<XYZ> section;
            if (Shape == ConnectorProfileType.Round)
            {
                if (_diameter <= 0) yield break;
                section = Enumerable.Range(0, 16).Select(i => a + u * (_diameter / 2 * Math.Cos(i * Math.PI / 8)) + v * (_diameter / 2 * Math.Sin(i * Math.PI / 8))).ToList();
            }
            else
            {
                if (_width <= 0 || _height <= 0) yield break;
                section = new List<XYZ> { a - u * (_width / 2) - v * (_height / 2), a + u * (_width / 2) - v * (_height / 2),
                                          a + u * (_width / 2) + v * (_height / 2), a - u * (_width / 2) + v * (_height / 2) };
            }
            yield return Solid.Extrude(section, line.GetEndPoint(1) - a);
        }
    }

    /// <summary>Fittings placed between runs.</summary>
    internal static partial class MEPFitting
    {
        internal static FamilyInstance Elbow(Document doc, Connector a, Connector b)
        {
            if (a == null || b == null) throw new Exceptions.ArgumentNullException("connector");
            if (a.Links.Count == 1 && a.Links[0] == b) a.DisconnectFrom(b);   // two runs joined end to end: the elbow goes between them
            if (a.IsConnected || b.IsConnected) throw new Exceptions.InvalidOperationException("A connector is already joined.");
            if (!a.Origin.IsAlmostEqualTo(b.Origin, 1e-4)) throw new Exceptions.InvalidOperationException("The connectors do not meet.");
            var cat = a.Owner.Category?.BuiltIn == BuiltInCategory.OST_DuctCurves ? BuiltInCategory.OST_DuctFitting
                    : a.Owner.Category?.BuiltIn == BuiltInCategory.OST_Conduit ? BuiltInCategory.OST_ConduitFitting
                    : a.Owner.Category?.BuiltIn == BuiltInCategory.OST_CableTray ? BuiltInCategory.OST_CableTrayFitting
                    : BuiltInCategory.OST_PipeFitting;
            var at = a.Origin;
            var fitting = new FamilyInstance(cat);
            fitting.Location = new LocationPoint(at) { Owner = fitting };
            fitting.LoadLevel(a.Owner.LevelId);
            doc.Add(fitting);
            var m = new ConnectorManager(fitting);
            m.List.Add(new Connector(fitting, 0, () => at, a.Shape));
            m.List.Add(new Connector(fitting, 1, () => at, b.Shape));
            fitting.MEPModel = new MEPModel(m);
            m.List[0].ConnectTo(a);
            m.List[1].ConnectTo(b);
            return fitting;
        }
    }

    public partial class MEPModel
    {
        internal MEPModel(ConnectorManager manager) { ConnectorManager = manager; }
        public ConnectorManager ConnectorManager { get; }
    }
}

namespace Autodesk.Revit.DB.Plumbing
{
    public partial class Pipe : MEPCurve
    {
        internal Pipe(Line line) : base(BuiltInCategory.OST_PipeCurves, line, ConnectorProfileType.Round) { }
    }
}

namespace Autodesk.Revit.DB.Mechanical
{
    public partial class Duct : MEPCurve
    {
        internal Duct(Line line, ConnectorProfileType shape) : base(BuiltInCategory.OST_DuctCurves, line, shape) { }
    }
}

namespace Autodesk.Revit.DB.Electrical
{
    public partial class Conduit : MEPCurve
    {
        internal Conduit(Line line) : base(BuiltInCategory.OST_Conduit, line, ConnectorProfileType.Round) { }
    }

    public partial class CableTray : MEPCurve
    {
        internal CableTray(Line line) : base(BuiltInCategory.OST_CableTray, line, ConnectorProfileType.Rectangular) { }
    }
}
