// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// The host application and the creation calls (doc.Create, app.Create) that add elements to a document.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;

namespace Autodesk.Revit.ApplicationServices
{
    /// <summary>The host session. The host (or a test) makes one with the Revit version it plays and opens model
    /// files with <see cref="OpenDocumentFile"/>.</summary>
    public partial class Application
    {
        private static readonly List<Document> Open = new List<Document>();
        internal readonly List<Document> Documents = new List<Document>();

        public Application() : this("2019") { }
        public Application(string versionNumber)
        {
            VersionNumber = versionNumber;
            Create = new Autodesk.Revit.Creation.Application();
        }

        public string VersionNumber { get; }
        public Autodesk.Revit.Creation.Application Create { get; }

        /// <summary>Reads a model file (see ModelFile.cs for its format). The document's PathName is the path in the
        /// host's Windows form: on Linux its separators are '\' (which MONO_IOMAP=all opens).</summary>
        public Document OpenDocumentFile(string fileName)
        {
            var doc = new Document(this, System.IO.Path.DirectorySeparatorChar == '/' ? fileName.Replace('/', '\\') : fileName);
            if (string.Equals(System.IO.Path.GetExtension(fileName), ".rfa", StringComparison.OrdinalIgnoreCase)) doc.FamilyName = System.IO.Path.GetFileNameWithoutExtension(fileName);   // a family file opens as a family document
            ModelFile.Read(doc, fileName);
            if (doc.ProjectInformation == null) doc.Place(new ProjectInfo(), doc.NextId);
            Opened(doc);
            RaiseDocumentOpened(doc);
            return doc;
        }

        private Document Opened(Document doc)
        {
            Documents.Add(doc);
            lock (Open) Open.Add(doc);
            return doc;
        }

        internal static List<Document> OpenDocuments() { lock (Open) return Open.ToList(); }
    }
}

namespace Autodesk.Revit.Creation
{
    public partial class Application
    {
        internal Application() { }

        /// <summary>The plane of a flat closed loop of curves.</summary>
        public Plane NewPlane(CurveArray curves) => Plane.FromPoints(Solid.Outline(curves.Items));
    }

    /// <summary>doc.Create: adds elements to its document (inside a transaction).</summary>
    public partial class Document
    {
        private readonly DB.Document _doc;
        internal Document(DB.Document doc) { _doc = doc; }

        /// <summary>A point-placed instance on a level. A column reaches from the level to the next level up (or, with
        /// no level above, to the type's height "H").</summary>
        public FamilyInstance NewFamilyInstance(XYZ location, FamilySymbol symbol, Level level, StructuralType structuralType)
        {
            if (symbol == null || level == null) throw new Exceptions.ArgumentNullException(symbol == null ? "symbol" : "level");
            if (!symbol.IsActive) throw new Exceptions.ArgumentException("The symbol is not active.");
            var fi = new FamilyInstance(symbol, structuralType);
            fi.Location = new LocationPoint(location) { Owner = fi };
            _doc.Add(fi);
            if (fi.IsColumn)
            {
                var above = _doc.Elements.Values.OfType<Level>().Where(l => l.Elevation > level.Elevation + 1e-9).OrderBy(l => l.Elevation).FirstOrDefault();
                fi.get_Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM).Set(level.Id);
                fi.get_Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM).Set((above ?? level).Id);
                if (above == null) fi.get_Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM).Set(symbol.Size("H"));
            }
            else { fi.LoadLevel(level.Id); fi.BindPlacedOnLevel(); }
            return fi;
        }

        /// <summary>The forms of releases before 2016.</summary>
        public Grid NewGrid(Line line) => Grid.Make(_doc, line);
        public Grid NewGrid(Arc arc) => Grid.Make(_doc, arc);
        public Level NewLevel(double elevation) => Level.Create(_doc, elevation);

        /// <summary>A text note in <paramref name="view"/> with the document's first text type; its turn follows
        /// <paramref name="baseVec"/> in the view's plane.</summary>
        public TextNote NewTextNote(View view, XYZ origin, XYZ baseVec, XYZ upVec, double lineWidth, TextAlignFlags textAlign, string text)
        {
            var align = (textAlign & TextAlignFlags.TEF_ALIGN_RIGHT) != 0 ? HorizontalTextAlignment.Right
                : (textAlign & TextAlignFlags.TEF_ALIGN_CENTER) != 0 ? HorizontalTextAlignment.Center : HorizontalTextAlignment.Left;
            var options = new TextNoteOptions { Rotation = XYZ.BasisX.AngleOnPlaneTo(baseVec, XYZ.BasisZ), HorizontalAlignment = align };
            return TextNote.Create(_doc, view.Id, origin, text, options);
        }

        public IndependentTag NewTag(View view, Element elemToTag, bool addLeader, TagMode tagMode, TagOrientation tagOrientation, XYZ pnt)
        {
            if (view == null || elemToTag == null) throw new Exceptions.ArgumentNullException(view == null ? "view" : "elemToTag");
            return _doc.Add(new IndependentTag(elemToTag.Id, pnt, addLeader, tagOrientation) { OwnerViewId = view.Id });
        }

        /// <summary>An elbow joining two open connectors that meet at one point.</summary>
        public FamilyInstance NewElbowFitting(Connector connector1, Connector connector2) => MEPFitting.Elbow(_doc, connector1, connector2);
    }
}
