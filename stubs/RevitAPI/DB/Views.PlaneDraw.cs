// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Additions for 055 PlaneDrawLib (图名): a view's 视图比例 (VIEW_SCALE_PULLDOWN_METRIC), an integer that is the view's
// Scale and shows as "1 : 100"; and the instance parameters of a view-specific family instance (an annotation such as
// the title mark), which it takes from its family (the <Param> of a <Family> in the model file), as a hosted instance
// does (Openings.DorsaTo.cs).
using System;
using System.Globalization;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class View
    {
        /// <summary>Gives the view its 视图比例: reading it reads Scale, setting it sets Scale.</summary>
        internal void BindScaleParameter()
        {
            var p = Params.Add(new Parameter(this, "视图比例", BuiltInParameter.VIEW_SCALE_PULLDOWN_METRIC, StorageType.Integer, ParameterType.Integer,
                null, false, () => Scale, v => Scale = Convert.ToInt32(v, CultureInfo.InvariantCulture)));
            p.ValueText = () => "1 : " + Scale.ToString(CultureInfo.InvariantCulture);
            BindDisplayStyleParameter();
        }

        internal override void BindParameters() => BindScaleParameter();
    }

    public partial class Parameter
    {
        /// <summary>The text the user interface shows for the value, where it is not the number itself.</summary>
        internal Func<string> ValueText;
    }

    public partial class FamilyInstance
    {
        /// <summary>Takes the family's own parameters as the instance's, with their values as the family gives them.</summary>
        internal void TakeFamilyParameters(FamilySymbol symbol)
        {
            var family = symbol?.Family;
            if (family == null) return;
            foreach (var p in family.Params.Items.Where(p => p.BuiltIn == BuiltInParameter.INVALID))
                AddParameter(p.Definition.Name, p.StorageType, p.Definition.ParameterType, p.Value);
        }
    }
}
