// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 012 DorsaTo's pipe, duct and tray tools call: the fittings the host places between runs (tees, crosses,
// transitions, unions), which join the runs' connectors; piping system types, the sizes of a pipe segment and the
// criteria of a routing rule (绘制立管 adds the size it draws to the pipe type's segment and widens the rule to it).
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    /// <summary>One size of a pipe segment (feet).</summary>
    public partial class MEPSize
    {
        public MEPSize(double nominalDiameter, double innerDiameter, double outerDiameter, bool usedInSizeLists, bool usedInSizing)
        {
            NominalDiameter = nominalDiameter; InnerDiameter = innerDiameter; OuterDiameter = outerDiameter;
            UsedInSizeLists = usedInSizeLists; UsedInSizing = usedInSizing;
        }
        public double NominalDiameter { get; }
        public double InnerDiameter { get; }
        public double OuterDiameter { get; }
        public bool UsedInSizeLists { get; }
        public bool UsedInSizing { get; }
    }

    public partial class PipeSegment
    {
        private readonly List<MEPSize> _sizes = new List<MEPSize>();
        public ICollection<MEPSize> GetSizes() => _sizes.ToList();
        /// <summary>Adds a size; a segment holds one size per nominal diameter.</summary>
        public void AddSize(MEPSize size)
        {
            if (size == null) throw new Exceptions.ArgumentNullException(nameof(size));
            if (_sizes.Any(s => Math.Abs(s.NominalDiameter - size.NominalDiameter) < 1e-9)) throw new Exceptions.ArgumentException("The segment has this size already.");
            Document?.Journal(() => _sizes.Remove(size));
            _sizes.Add(size);
        }
    }

    /// <summary>The type of a system (supply, return, …) that runs belong to.</summary>
    public partial class MEPSystemType : ElementType
    {
        internal MEPSystemType(BuiltInCategory category) : base(category) { }
    }

    /// <summary>What a routing rule asks of a run to apply to.</summary>
    public abstract partial class RoutingCriterionBase { }

    public partial class PrimarySizeCriterion : RoutingCriterionBase { }

    public partial class RoutingPreferenceRule
    {
        public RoutingCriterionBase GetCriterion(int index) => Criteria[index];
        /// <summary>Removes the criterion at the index (the API's own spelling).</summary>
        public void RemoveCriteron(int index) => Criteria.RemoveAt(index);
    }
}

namespace Autodesk.Revit.DB.Plumbing
{
    public partial class PipingSystemType : MEPSystemType
    {
        internal PipingSystemType() : base(BuiltInCategory.INVALID) { }
    }
}

namespace Autodesk.Revit.DB
{
    public partial class Connector
    {
        /// <summary>Whether this connector is joined to the other one.</summary>
        public bool IsConnectedTo(Connector connector) => connector != null && Links.Contains(connector);
    }

    internal static partial class MEPFitting
    {
        /// <summary>A fitting of the kind at the point where the runs' connectors meet, one port joined to each.</summary>
        internal static FamilyInstance Join(Document doc, PartType partType, params Connector[] ends)
        {
            if (ends.Any(c => c == null)) throw new Exceptions.ArgumentNullException("connector");
            if (ends.Any(c => c.IsConnected)) throw new Exceptions.InvalidOperationException("A connector is already joined.");
            var at = ends[0].Origin;
            if (ends.Any(c => !c.Origin.IsAlmostEqualTo(at, 1e-4))) throw new Exceptions.InvalidOperationException("The connectors do not meet.");
            var owner = ends[0].Owner.Category?.BuiltIn;
            var cat = owner == BuiltInCategory.OST_DuctCurves ? BuiltInCategory.OST_DuctFitting
                    : owner == BuiltInCategory.OST_Conduit ? BuiltInCategory.OST_ConduitFitting
                    : owner == BuiltInCategory.OST_CableTray ? BuiltInCategory.OST_CableTrayFitting
                    : BuiltInCategory.OST_PipeFitting;
            var fitting = new FamilyInstance(cat);
            fitting.Location = new LocationPoint(at) { Owner = fitting };
            fitting.LoadLevel(ends[0].Owner.LevelId);
            doc.Add(fitting);
            var m = new ConnectorManager(fitting);
            for (var i = 0; i < ends.Length; i++) m.List.Add(new Connector(fitting, i, () => at, ends[i].Shape));
            fitting.MEPModel = new Mechanical.MechanicalFitting(m, partType);
            for (var i = 0; i < ends.Length; i++) m.List[i].ConnectTo(ends[i]);
            return fitting;
        }
    }
}

namespace Autodesk.Revit.Creation
{
    using System;
    using Autodesk.Revit.DB;

    public partial class Document
    {
        /// <summary>A tee joining the two ends of a main run (1, 2) and a branch (3) where they meet.</summary>
        public FamilyInstance NewTeeFitting(Connector connector1, Connector connector2, Connector connector3) =>
            DB.MEPFitting.Join(_doc, PartType.Tee, connector1, connector2, connector3);

        /// <summary>A cross joining four ends where they meet (1, 2 one run, 3, 4 the other).</summary>
        public FamilyInstance NewCrossFitting(Connector connector1, Connector connector2, Connector connector3, Connector connector4) =>
            DB.MEPFitting.Join(_doc, PartType.Cross, connector1, connector2, connector3, connector4);

        /// <summary>A transition joining two ends of different sizes where they meet; ends of one size need none, and
        /// none is placed (null).</summary>
        public FamilyInstance NewTransitionFitting(Connector connector1, Connector connector2)
        {
            if (connector1?.Owner is MEPCurve a && connector2?.Owner is MEPCurve b && a.Shape == b.Shape &&
                Math.Abs(a.Diameter - b.Diameter) < 1e-9 && Math.Abs(a.Width - b.Width) < 1e-9 && Math.Abs(a.Height - b.Height) < 1e-9)
                return null;
            return DB.MEPFitting.Join(_doc, PartType.Transition, connector1, connector2);
        }

        /// <summary>A union joining two ends of a straight run where they meet.</summary>
        public FamilyInstance NewUnionFitting(Connector connector1, Connector connector2) =>
            DB.MEPFitting.Join(_doc, PartType.Union, connector1, connector2);
    }
}
