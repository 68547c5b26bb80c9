// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 015's CAD drawing list (CADListForm: 图纸显示隐藏) reads of an imported drawing: the drawing's type is a CAD link
// type, the drawing stands on the level of the plan it was imported into, and it has a category of its own, named
// after its file, whose subcategories are its layers.
using System.Linq;

namespace Autodesk.Revit.DB
{
    /// <summary>The type of an imported or linked CAD drawing (named after its file).</summary>
    public partial class CADLinkType : ElementType
    {
        internal CADLinkType() : base(BuiltInCategory.INVALID) { }
    }

    public partial class ImportInstance
    {
        /// <summary>The level of the plan the drawing was imported into (its base level).</summary>
        public override ElementId LevelId => IdOf(BuiltInParameter.IMPORT_BASE_LEVEL);

        /// <summary>The drawing's own category: named after its file, with a subcategory for each layer its pieces are
        /// drawn on (Document.Import gives it to the import).</summary>
        internal Category DrawingCategory()
        {
            var category = Category.NewSub(null, FilePath.Substring(System.Math.Max(FilePath.LastIndexOf('/'), FilePath.LastIndexOf('\\')) + 1));
            foreach (var layer in Drawing().Select(g => (Document.GetElement(g.GraphicsStyleId) as GraphicsStyle)?.GraphicsStyleCategory?.Name)
                                           .Where(n => n != null).Concat(TextLayers()).Distinct())
                category.SubCategories.Items[layer] = Category.NewSub(category, layer);
            return category;
        }
    }
}
