// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 012 DorsaTo's 开洞 (openings and sleeves where runs pass walls, floors and beams) calls: a rectangular opening
// in a wall from two corners, an opening in a beam or column through one of its faces, an instance placed in a host
// at a point (a round wall opening family), loading one type of a family file (with its family, when the document lacks it). An instance placed in a host takes
// the family's own parameters (those the family element holds) as its instance parameters, and its elevation
// (INSTANCE_ELEVATION_PARAM) is its point's height above its host's level.
using System;
using System.IO;
using System.Linq;
using Autodesk.Revit.DB.Structure;

namespace Autodesk.Revit.Creation
{
    using Autodesk.Revit.DB;

    /// <summary>The face of a family instance an opening is cut through.</summary>
    public enum eRefFace { Left, Bottom, Wall }

    public partial class Document
    {
        /// <summary>A rectangular opening in the wall, spanning the two opposite corners in the wall's plane.</summary>
        public Opening NewOpening(Wall wall, XYZ pntStart, XYZ pntEnd)
        {
            if (wall == null || pntStart == null || pntEnd == null) throw new Exceptions.ArgumentNullException(wall == null ? "wall" : pntStart == null ? "pntStart" : "pntEnd");
            var curve = (wall.Location as LocationCurve)?.Curve ?? throw new Exceptions.ArgumentException("The wall has no location line.");
            var t = curve.TangentAt(0.5);
            var along = new XYZ(t.X, t.Y, 0).Normalize();
            var run = (pntEnd - pntStart).DotProduct(along);
            if (Math.Abs(run) < 1e-9 || Math.Abs(pntEnd.Z - pntStart.Z) < 1e-9) throw new Exceptions.ArgumentException("The corners make no rectangle.");
            var a = pntStart; var b = pntStart + along * run; var c = pntEnd; var d = pntEnd - along * run;
            return _doc.Add(new Opening(wall, new Curve[] { Line.CreateBound(a, b), Line.CreateBound(b, c), Line.CreateBound(c, d), Line.CreateBound(d, a) }));
        }

        /// <summary>An opening with the closed profile through a face of a beam, brace or column.</summary>
        public Opening NewOpening(Element famInstElement, CurveArray profile, eRefFace iFace)
        {
            if (famInstElement == null || profile == null) throw new Exceptions.ArgumentNullException(famInstElement == null ? nameof(famInstElement) : nameof(profile));
            if (!(famInstElement is FamilyInstance)) throw new Exceptions.ArgumentException("The element is not a family instance.");
            return _doc.Add(new Opening(famInstElement, profile.Items));
        }

        /// <summary>An instance at the point in a host (a wall, floor or beam), on the host's level.</summary>
        public FamilyInstance NewFamilyInstance(XYZ location, FamilySymbol symbol, Element host, StructuralType structuralType)
        {
            if (location == null || symbol == null || host == null) throw new Exceptions.ArgumentNullException(location == null ? "location" : symbol == null ? "symbol" : "host");
            if (!symbol.IsActive) throw new Exceptions.ArgumentException("The symbol is not active.");
            if (host.Document != _doc) throw new Exceptions.ArgumentException("The host is not in this document.");
            var fi = new FamilyInstance(symbol, structuralType) { HostId = host.Id };
            var point = new LocationPoint(location) { Owner = fi };
            fi.Location = point;
            fi.LoadLevel(host.LevelId);
            var family = symbol.Family;
            if (family != null)
                foreach (var p in family.Params.Items.Where(p => p.BuiltIn == BuiltInParameter.INVALID))
                    fi.AddParameter(p.Definition.Name, p.StorageType, p.Definition.ParameterType, p.Value);
            Func<double> levelZ = () => (_doc.GetElement(host.LevelId) as Level)?.Elevation ?? 0;
            fi.AddBuiltIn(BuiltInParameter.INSTANCE_ELEVATION_PARAM, StorageType.Double, ParameterType.Length, null, false,
                () => point.Point.Z - levelZ(),
                v => point.Point = new XYZ(point.Point.X, point.Point.Y, levelZ() + Convert.ToDouble(v)));
            return _doc.Add(fi);
        }
    }
}

namespace Autodesk.Revit.DB
{
    public partial class Document
    {
        /// <summary>Loads the family file's type of that name (with its family, if the document lacks it); false when
        /// the type is already there or the file has no such type.</summary>
        public bool LoadFamilySymbol(string filename, string name, out FamilySymbol symbol)
        {
            symbol = null;
            var familyName = Path.GetFileNameWithoutExtension(filename);
            var family = Elements.Values.OfType<Family>().FirstOrDefault(f => f.Name == familyName);
            if (family != null && Elements.Values.OfType<FamilySymbol>().Any(s => s.FamilyId == family.Id && s.Name == name)) return false;
            var source = new Document(Application, filename);
            ModelFile.Read(source, filename);
            var sym = source.Elements.Values.OfType<FamilySymbol>().FirstOrDefault(s => s.Name == name);
            if (sym == null) return false;
            if (family == null)
            {
                var fam = source.Elements.Values.OfType<Family>().First(f => f.Id == sym.FamilyId);
                family = (Family)fam.CloneShallow();
                family.CopyStateFrom(fam);
                family.LoadName(familyName);
                Add(family);
            }
            var copy = (FamilySymbol)sym.CloneShallow();
            copy.CopyStateFrom(sym);
            copy.FamilyId = family.Id;
            symbol = Add(copy);
            return true;
        }
    }
}

namespace Autodesk.Revit.DB
{
    public partial class BoundingBoxIntersectsFilter
    {
        /// <summary>With <paramref name="inverted"/>, the filter passes the elements whose box misses the outline.</summary>
        public BoundingBoxIntersectsFilter(Outline outline, bool inverted) : this(outline) { Inverted = inverted; }
        public bool Inverted { get; }
    }
}
