// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 038 UIClassIxrevik (the add-in's start) calls: the analysis and discipline switches of the application, the
// options of opening a model, dropping every warning of a transaction, the spatial elements (rooms) its room
// updater watches, and the changes that 015's UpdaterCommand (which the start calls) registers its updaters for.
using System.Linq;

namespace Autodesk.Revit.DB
{
    /// <summary>How a model file is opened. The stand-in's model files have no central model, worksharing or audit, so
    /// the options are kept without effect.</summary>
    public partial class OpenOptions
    {
        public OpenOptions() { }
        public bool Audit { get; set; }
        public bool AllowOpeningLocalByWrongUser { get; set; }
    }

    public partial class FailuresAccessor
    {
        /// <summary>Dismisses every warning of the transaction; errors stay.</summary>
        public void DeleteAllWarnings()
        {
            foreach (var m in Messages.Where(m => m.GetSeverity() == FailureSeverity.Warning).ToList()) Messages.Remove(m);
        }
    }

    /// <summary>An element that bounds a space: a room.</summary>
    public abstract partial class SpatialElement : Element
    {
        internal SpatialElement(BuiltInCategory category) : base(category) { }
    }
}

namespace Autodesk.Revit.ApplicationServices
{
    public partial class Application
    {
        // The application's discipline and analysis switches: kept, with no analysis in this host to turn on or off.
        public bool IsElectricalAnalysisEnabled { get; set; }
        public bool IsElectricalEnabled { get; set; } = true;
        public bool IsEnergyAnalysisEnabled { get; set; }
        public bool IsMechanicalAnalysisEnabled { get; set; }
        public bool IsMechanicalEnabled { get; set; } = true;
        public bool IsPipingAnalysisEnabled { get; set; }
        public bool IsStructuralAnalysisEnabled { get; set; }
    }
}

namespace Autodesk.Revit.DB
{
    // What 015's UpdaterCommand (started by 038's start) registers its updaters with: the changes that trigger them.
    public partial class Element
    {
        public static ChangeType GetChangeTypeElementDeletion() => ChangeType.Deletion;
        public static ChangeType GetChangeTypeAny() => ChangeType.Any;
        /// <summary>A change of the parameter of the id (a built-in parameter's id).</summary>
        public static ChangeType GetChangeTypeParameter(ElementId parameterId) => ChangeType.OfParameter(parameterId);
    }

    public partial class ChangeType
    {
        internal static readonly ChangeType Deletion = new ChangeType("deletion"), Any = new ChangeType("any");
        internal static ChangeType OfParameter(ElementId parameterId) => new ChangeType("parameter " + parameterId);
    }
}

namespace Autodesk.Revit.DB.Plumbing
{
    /// <summary>A flexible pipe (model files hold none).</summary>
    public partial class FlexPipe : MEPCurve
    {
        internal FlexPipe(Line line) : base(BuiltInCategory.OST_FlexPipeCurves, line, ConnectorProfileType.Round) { }
    }
}

namespace Autodesk.Revit.DB.Mechanical
{
    /// <summary>A flexible duct (model files hold none).</summary>
    public partial class FlexDuct : MEPCurve
    {
        internal FlexDuct(Line line, ConnectorProfileType shape) : base(BuiltInCategory.OST_FlexDuctCurves, line, shape) { }
    }
}
