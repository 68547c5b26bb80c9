using Autodesk.Revit.DB;
namespace RaldaZa.AzRevitBase.Tools {
	/// <summary>
	/// 相交的两个元素: a pair of elements whose bodies intersect; Elem1 is the one whose solid was tested.
	/// </summary>
	public class GeomIntersectElement {
		public Element Elem1 { get; set; }
		public Element Elem2 { get; set; }
	}
}
