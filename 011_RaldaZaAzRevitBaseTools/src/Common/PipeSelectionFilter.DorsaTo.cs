using Autodesk.Revit.DB;
using Autodesk.Revit.UI.Selection;
namespace RaldaZa.AzRevitBase.Common {
	/// <summary>
	/// 管线类别: the kind of run a pick takes.
	/// </summary>
	public enum PipeSelectionFilterCategory {
		Pipe,
		Duct,
		CableTray,
		Conduit
	}

	/// <summary>
	/// 管线选择过滤: lets the user pick runs of one kind only (012 DorsaTo's duct connection); with
	/// <paramref name="onlyCurve"/> false also the fittings of that kind.
	/// </summary>
	public class PipeSelectionFilter : ISelectionFilter {
		readonly BuiltInCategory _curve, _fitting;
		readonly bool _onlyCurve;

		public PipeSelectionFilter(PipeSelectionFilterCategory category, bool onlyCurve) {
			_onlyCurve = onlyCurve;
			switch (category) {
				case PipeSelectionFilterCategory.Duct: _curve = BuiltInCategory.OST_DuctCurves; _fitting = BuiltInCategory.OST_DuctFitting; break;
				case PipeSelectionFilterCategory.CableTray: _curve = BuiltInCategory.OST_CableTray; _fitting = BuiltInCategory.OST_CableTrayFitting; break;
				case PipeSelectionFilterCategory.Conduit: _curve = BuiltInCategory.OST_Conduit; _fitting = BuiltInCategory.OST_ConduitFitting; break;
				default: _curve = BuiltInCategory.OST_PipeCurves; _fitting = BuiltInCategory.OST_PipeFitting; break;
			}
		}

		public bool AllowElement(Element elem) {
			if (elem == null || elem.Category == null) {
				return false;
			}
			int category = elem.Category.Id.IntegerValue;
			return (elem is MEPCurve && category == (int)_curve) || (!_onlyCurve && category == (int)_fitting);
		}

		public bool AllowReference(Reference reference, XYZ position) {
			return false;
		}
	}
}
