// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 015 GarsaFen reads of a wall: which way its exterior faces (Orientation), in plan, square to its location line
// at the middle: to the left of the line's direction (the side a wall drawn clockwise shows outward).
using System.Collections.Generic;
namespace Autodesk.Revit.DB
{
    public partial class Wall
    {
        public XYZ Orientation
        {
            get
            {
                var curve = (Location as LocationCurve)?.Curve;
                if (curve == null) return XYZ.BasisY;
                var t = curve.TangentAt(0.5);
                return XYZ.BasisZ.CrossProduct(new XYZ(t.X, t.Y, 0)).Normalize();
            }
        }
    }
}

namespace Autodesk.Revit.DB
{
    /// <summary>Which line of a wall its location line is (the wall's WALL_KEY_REF_PARAM), by number.</summary>
    public enum WallLocationLine { WallCenterline = 0, CoreCenterline = 1, FinishFaceExterior = 2, FinishFaceInterior = 3, CoreExterior = 4, CoreInterior = 5 }
}

namespace Autodesk.Revit.DB
{
    // What 015 GarsaFen's structure, type and view commands read besides.
    public partial class Wall
    {
        /// <summary>The inserts the wall hosts: its family instances (doors, windows) and, with addRectOpenings, its
        /// openings. Shadows, embedded walls and shared embedded inserts are not kept here, so those flags add nothing.</summary>
        public IList<ElementId> FindInserts(bool addRectOpenings, bool includeShadows, bool includeEmbeddedWalls, bool includeSharedEmbeddedInserts)
        {
            var ids = new List<ElementId>();
            if (Document == null) return ids;
            foreach (var e in Document.Elements.Values)
            {
                if (e is FamilyInstance fi && fi.Host?.Id == Id) ids.Add(e.Id);
                else if (addRectOpenings && e is Opening op && op.Host?.Id == Id) ids.Add(e.Id);
            }
            return ids;
        }
    }

    public partial class ElementType
    {
        /// <summary>Whether the type can be duplicated: every type kept here can.</summary>
        public bool CanBeCopied => true;
    }

    public partial class Category
    {
        /// <summary>Whether the category's visibility can be set in the view: here in every view.</summary>
        public bool AllowsVisibilityControl(View view) => view != null;
    }

    public partial class View
    {
        /// <summary>The view template that governs the view; InvalidElementId (-1) when none.</summary>
        public ElementId ViewTemplateId { get; set; } = ElementId.InvalidElementId;
    }

    public partial class OverrideGraphicSettings
    {
        public int CutLineWeight { get; private set; } = -1;
        public OverrideGraphicSettings SetCutLineWeight(int lineWeight) { CutLineWeight = lineWeight; return this; }
    }
}

namespace Autodesk.Revit.DB
{
    public partial class Category
    {
        /// <summary>The category whose id is given (Nothing when no category has it).</summary>
        public static Category GetCategory(Document document, ElementId categoryId) =>
            categoryId == null ? null : Of((BuiltInCategory)categoryId.IntegerValue);
    }

    public partial class BoundingBoxContainsPointFilter
    {
        /// <summary>With a tolerance, the point may lie that far outside the box.</summary>
        private readonly double _tolerance;
        public BoundingBoxContainsPointFilter(XYZ point, double tolerance) : this(point) { _tolerance = tolerance; }
    }

    /// <summary>The groups (instances) of a group type.</summary>
    public partial class GroupSet : System.Collections.IEnumerable
    {
        internal readonly List<Group> Items = new List<Group>();
        public int Size => Items.Count;
        public bool IsEmpty => Items.Count == 0;
        public System.Collections.IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    public partial class GroupType
    {
        /// <summary>The groups placed of this type.</summary>
        public GroupSet Groups
        {
            get
            {
                var set = new GroupSet();
                if (Document == null) return set;
                foreach (var e in Document.Elements.Values)
                    if (e is Group g && g.GetTypeId() == Id) set.Items.Add(g);
                return set;
            }
        }
    }

    public partial class MEPSystem
    {
        /// <summary>The elements the system serves.</summary>
        public ElementSet Elements => Network;
    }
}

namespace Autodesk.Revit.DB.Mechanical
{
    public partial class MechanicalSystem
    {
        /// <summary>The ducts and fittings of the system.</summary>
        public ElementSet DuctNetwork => Network;
    }
}

namespace Autodesk.Revit.DB
{
    public partial class Wall
    {
        /// <summary>A wall shows the name of its type (as a family instance shows its symbol's).</summary>
        public override string Name { get => WallType?.Name ?? base.Name; set => base.Name = value; }
    }
}
