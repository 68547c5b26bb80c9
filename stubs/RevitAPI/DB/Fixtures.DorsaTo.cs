// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 012 DorsaTo's 卫浴设备连接 (joining a sanitary fixture's outlet to a drain) calls: the flow direction a
// connector is given (a run's ends and the host's fittings are bidirectional), and pipes drawn from a connector,
// whose start is joined to that connector and which take the size and system of the run the connector belongs to.
using System.Linq;

namespace Autodesk.Revit.DB
{
    public enum FlowDirectionType { Bidirectional = 0, In = 1, Out = 2 }

    public partial class Connector
    {
        internal FlowDirectionType Flow = FlowDirectionType.Bidirectional;
        /// <summary>The flow direction the connector is given.</summary>
        public FlowDirectionType AssignedFlowDirection => Flow;
    }
}

namespace Autodesk.Revit.DB.Plumbing
{
    public partial class Pipe
    {
        /// <summary>A pipe from the connector to the point, joined to the connector.</summary>
        public static Pipe Create(Document document, ElementId pipeTypeId, ElementId levelId, Connector startConnector, XYZ endPoint)
        {
            if (startConnector == null || endPoint == null) throw new Exceptions.ArgumentNullException(startConnector == null ? nameof(startConnector) : nameof(endPoint));
            var pipe = Drawn(document, pipeTypeId, levelId, startConnector, endPoint);
            pipe.ConnectorManager.List[0].ConnectTo(startConnector);
            return pipe;
        }

        /// <summary>A pipe from one connector to the other, joined to both.</summary>
        public static Pipe Create(Document document, ElementId pipeTypeId, ElementId levelId, Connector startConnector, Connector endConnector)
        {
            if (startConnector == null || endConnector == null) throw new Exceptions.ArgumentNullException(startConnector == null ? nameof(startConnector) : nameof(endConnector));
            var pipe = Drawn(document, pipeTypeId, levelId, startConnector, endConnector.Origin);
            pipe.ConnectorManager.List[0].ConnectTo(startConnector);
            pipe.ConnectorManager.List[1].ConnectTo(endConnector);
            return pipe;
        }

        private static Pipe Drawn(Document document, ElementId pipeTypeId, ElementId levelId, Connector start, XYZ end)
        {
            var run = start.Owner as Pipe ?? (start.Owner as FamilyInstance)?.MEPModel?.ConnectorManager.List
                          .SelectMany(c => c.Links).Select(c => c.Owner).OfType<Pipe>().FirstOrDefault();
            var pipe = new Pipe(Line.CreateBound(start.Origin, end)) { SystemTypeId = run?.SystemTypeId ?? ElementId.InvalidElementId };
            pipe.LoadTypeId(pipeTypeId);
            pipe.LoadLevel(levelId);
            if (run != null) pipe.LoadSize(run.Diameter, 0, 0);
            return document.Add(pipe);
        }
    }
}
