// Stand-in for the host program's API (Revit): what 015 GarsaFen's foundation group (BaseDraw, SplitFloor) reads on
// family parameters, blends, reference planes, parameter units and layer structures. Plain stand-in members, written from those callers.
namespace Autodesk.Revit.DB
{
    public partial class FamilyParameter
    {
        /// <summary>The stand-in's families hold no formulas, so no parameter is driven by one.</summary>
        public bool IsDeterminedByFormula { get; internal set; }
    }

    public partial class ReferencePlane
    {
        /// <summary>The plane's normal: from bubble to free end, crossed with the cut vector.</summary>
        public XYZ Normal => GetPlane().Normal;
    }

    /// <summary>The unit kind of a parameter's values (releases before 2021).</summary>
    public enum UnitType { UT_Undefined = -2, UT_Custom = -1, UT_Length = 0, UT_Area = 1, UT_Volume = 2, UT_Angle = 3, UT_Number = 4 }

    public abstract partial class Definition
    {
        /// <summary>The unit kind that goes with the parameter's value kind (a length parameter: UT_Length).</summary>
        public UnitType UnitType =>
            ParameterType == ParameterType.Length ? UnitType.UT_Length : ParameterType == ParameterType.Area ? UnitType.UT_Area
            : ParameterType == ParameterType.Volume ? UnitType.UT_Volume : ParameterType == ParameterType.Angle ? UnitType.UT_Angle
            : ParameterType == ParameterType.Number ? UnitType.UT_Number : UnitType.UT_Undefined;
    }

    public partial class Blend
    {
        /// <summary>Its material, and how far its top stands above its base (at first its body's height; the stand-in
        /// keeps a changed value and leaves the body as made).</summary>
        internal override void BindParameters()
        {
            AddBuiltIn(BuiltInParameter.MATERIAL_ID_PARAM, StorageType.ElementId, ParameterType.Invalid, ElementId.InvalidElementId);
            var box = Body?.GetBoundingBox();
            AddBuiltIn(BuiltInParameter.BLEND_END_PARAM, StorageType.Double, ParameterType.Length, box == null ? 0.0 : box.Max.Z - box.Min.Z);
        }
    }

    public partial class CompoundStructure
    {
        /// <summary>The layer whose thickness may vary (-1: none).</summary>
        public int VariableLayerIndex { get; set; } = -1;
    }
}
