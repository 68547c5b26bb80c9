// Stand-in for the host program's API (Revit): what 015 GarsaFen's slab-edge tools (CreateSlabEdgeHandler) call to
// place slab edges along a slab's edges and to describe a storage schema. Plain stand-in members, written from those
// callers.
using Autodesk.Revit.DB;
namespace Autodesk.Revit.DB
{
    public partial class SlabEdge
    {
        /// <summary>The edge of the host it runs along (its path).</summary>
        internal Curve Path;
    }

    namespace ExtensibleStorage
    {
        public partial class SchemaBuilder
        {
            /// <summary>The schema's description (kept, not shown anywhere here).</summary>
            public SchemaBuilder SetDocumentation(string documentation) { Documentation = documentation; return this; }
            internal string Documentation;
        }
    }
}

namespace Autodesk.Revit.Creation
{
    public partial class Document
    {
        /// <summary>A slab edge of the type along the referenced edge of a slab (inside a transaction).</summary>
        public SlabEdge NewSlabEdge(SlabEdgeType slabEdgeType, Reference slabEdge)
        {
            if (slabEdgeType == null || slabEdge == null) throw new Exceptions.ArgumentNullException(slabEdgeType == null ? nameof(slabEdgeType) : nameof(slabEdge));
            if (!(slabEdge.Target is Edge edge) || !(_doc.GetElement(slabEdge.ElementId) is Floor))
                throw new Exceptions.ArgumentException("The reference is not an edge of a slab.");
            var e = new SlabEdge { Path = edge.AsCurve() };
            e.LoadTypeId(slabEdgeType.Id);
            return _doc.Add(e);
        }
    }
}
