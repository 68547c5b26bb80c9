// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 069 CADIntoLibIxreVik's block conversions (附件转化, 风口转化: BlackChange) read of the runs they attach to: a
// duct's or pipe's offset (RBS_OFFSET_PARAM), the height of its line above its level (set, the run moves up or down);
// and what they read and set on the instances they place on the level: the family's own parameters (风口转化's 尺寸) and
// the elevation above the level (INSTANCE_ELEVATION_PARAM).
// What the duct conversion (DuctChangePreviewFrm) and the air terminal's connecting duct (风口转化) draw: a duct of a
// duct type and a mechanical system type on a level, its size set through the names the host's Chinese interface
// shows (宽度, 高度); and what the cable tray conversion (CableTrayChangPreviewFrm) draws: a tray of a type on a level.
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class MEPCurve
    {
        /// <summary>The run's offset: the height of its line's middle above its level.</summary>
        internal void BindLevelOffset() =>
            AddBuiltIn(BuiltInParameter.RBS_OFFSET_PARAM, StorageType.Double, ParameterType.Length, 0.0, false,
                () => LineMiddleZ() - LevelElevation(),
                v =>
                {
                    var location = (LocationCurve)Location;
                    var up = XYZ.BasisZ * ((double)v - (LineMiddleZ() - LevelElevation()));
                    location.Curve = Line.CreateBound(location.Curve.GetEndPoint(0) + up, location.Curve.GetEndPoint(1) + up);
                });

        private double LineMiddleZ()
        {
            var curve = ((LocationCurve)Location).Curve;
            return (curve.GetEndPoint(0).Z + curve.GetEndPoint(1).Z) / 2;
        }

        private double LevelElevation() => (Document?.GetElement(LevelId) as Level)?.Elevation ?? 0;
    }
}

namespace Autodesk.Revit.DB.Mechanical
{
    public partial class Duct
    {
        internal override void BindParameters() { base.BindParameters(); BindLevelOffset(); }

        /// <summary>A new duct between the points on the level, of the duct type (its shape: a rectangle) and the
        /// mechanical system type.</summary>
        public static Duct Create(Document document, ElementId systemTypeId, ElementId ductTypeId, ElementId levelId, XYZ startPoint, XYZ endPoint)
        {
            if (!(document.GetElement(ductTypeId) is DuctType)) throw new Exceptions.ArgumentException("The duct type is not in the document.");
            var duct = new Duct(Line.CreateBound(startPoint, endPoint), ConnectorProfileType.Rectangular) { SystemTypeId = systemTypeId };
            duct.LoadTypeId(ductTypeId);
            duct.LoadLevel(levelId);
            duct.BindShownSizeNames(document);
            return document.Add(duct);
        }
        internal ElementId SystemTypeId;
    }

    /// <summary>A system type of ducts (supply air, return air, ...).</summary>
    public partial class MechanicalSystemType : MEPSystemType
    {
        internal MechanicalSystemType() : base(BuiltInCategory.INVALID) { }
    }
}

namespace Autodesk.Revit.DB.Plumbing
{
    public partial class Pipe
    {
        internal override void BindParameters() { base.BindParameters(); BindLevelOffset(); }
    }
}

namespace Autodesk.Revit.DB
{
    public partial class FamilyInstance
    {
        /// <summary>A point-placed instance on a level: as one placed in a host (Openings.DorsaTo.cs), it takes the
        /// family's own parameters as its instance parameters, and its elevation (INSTANCE_ELEVATION_PARAM) is its
        /// point's height above the level (set, the instance moves up or down).</summary>
        internal void BindPlacedOnLevel()
        {
            if (!(Location is LocationPoint point)) return;
            var family = Symbol?.Family;
            if (family != null)
                foreach (var p in family.Params.Items.Where(p => p.BuiltIn == BuiltInParameter.INVALID && Params.Find(p.Definition.Name) == null))
                    AddParameter(p.Definition.Name, p.StorageType, p.Definition.ParameterType, p.Value);
            System.Func<double> levelZ = () => (Document?.GetElement(LevelId) as Level)?.Elevation ?? 0;
            AddBuiltIn(BuiltInParameter.INSTANCE_ELEVATION_PARAM, StorageType.Double, ParameterType.Length, null, false,
                () => point.Point.Z - levelZ(),
                v => point.Point = new XYZ(point.Point.X, point.Point.Y, levelZ() + System.Convert.ToDouble(v)));
        }
    }
}

namespace Autodesk.Revit.DB.Electrical
{
    public partial class CableTray
    {
        /// <summary>A new cable tray of the type between the points, on the level.</summary>
        public static CableTray Create(Document document, ElementId cableTrayType, XYZ startPoint, XYZ endPoint, ElementId levelId)
        {
            if (!(document.GetElement(cableTrayType) is CableTrayType)) throw new Exceptions.ArgumentException("The cable tray type is not in the document.");
            var tray = new CableTray(Line.CreateBound(startPoint, endPoint));
            tray.LoadTypeId(cableTrayType);
            tray.LoadLevel(levelId);
            return document.Add(tray);
        }
    }
}
