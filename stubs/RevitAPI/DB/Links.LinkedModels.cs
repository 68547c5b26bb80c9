// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 040 WelreMex's TestExecute names: linked models (a link type names a model file; an instance of it shows that
// file opened as its link document), copying elements from one document into another, the options these take, and
// the model arc. A model file names its links as ModelFile.Links.cs says.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Autodesk.Revit.DB
{
    /// <summary>How a link is made: whether its path is kept relative to the host model.</summary>
    public partial class RevitLinkOptions
    {
        internal readonly bool IsRelative;
        public RevitLinkOptions(bool isRelative) { IsRelative = isRelative; }
    }

    /// <summary>What <see cref="RevitLinkType.Create"/> made, or <see cref="RevitLinkType.Load"/> loaded: the link type.</summary>
    public partial class LinkLoadResult
    {
        internal LinkLoadResult(ElementId id) { ElementId = id; }
        public ElementId ElementId { get; }
    }

    public partial class RevitLinkType
    {
        /// <summary>The linked model file (a full path).</summary>
        internal string LinkPath = "";

        /// <summary>A link type for the model file at <paramref name="path"/> (inside a transaction), named after the file.</summary>
        public static LinkLoadResult Create(Document document, ModelPath path, RevitLinkOptions options)
        {
            if (document == null || path == null || options == null)
                throw new Exceptions.ArgumentNullException(document == null ? "document" : path == null ? "path" : "options");
            var file = ModelPathUtils.ConvertModelPathToUserVisiblePath(path);
            if (!File.Exists(file)) throw new Exceptions.ArgumentException("The linked model file does not exist: " + file);
            var type = new RevitLinkType { LinkPath = Path.GetFullPath(file) };
            type.LoadName(Path.GetFileName(file));
            document.Add(type);
            return new LinkLoadResult(type.Id);
        }

        /// <summary>The linked model file read into a document of its own (not one of the session's open documents).</summary>
        internal Document OpenLink(Autodesk.Revit.ApplicationServices.Application app)
        {
            var doc = new Document(app, LinkPath);
            ModelFile.Read(doc, LinkPath);
            if (doc.ProjectInformation == null) doc.Place(new ProjectInfo(), doc.NextId);
            return doc;
        }
    }

    public partial class RevitLinkInstance
    {
        /// <summary>An instance of the link type (inside a transaction); its document is the linked file opened.</summary>
        public static RevitLinkInstance Create(Document document, ElementId revitLinkTypeId)
        {
            if (document == null) throw new Exceptions.ArgumentNullException(nameof(document));
            var type = document.GetElement(revitLinkTypeId) as RevitLinkType
                       ?? throw new Exceptions.ArgumentException("The id is not a link type of the document.");
            var instance = new RevitLinkInstance();
            instance.LoadTypeId(type.Id);
            document.Add(instance);
            instance.LinkDocument = type.OpenLink(document.Application);
            return instance;
        }
    }

    /// <summary>How elements are pasted into another document.</summary>
    public partial class CopyPasteOptions
    {
        public CopyPasteOptions() { }
    }

    public static partial class ElementTransformUtils
    {
        /// <summary>Copies the elements of one document into another (inside a transaction of the target), placed by
        /// the transform. What a copy refers to (its type, its levels, a symbol's family) is the target's element of the
        /// same kind and name, or else is copied too. Returns the new ids, in the order given.</summary>
        public static ICollection<ElementId> CopyElements(Document sourceDocument, ICollection<ElementId> elementsToCopy,
            Document destinationDocument, Transform transform, CopyPasteOptions options)
        {
            if (sourceDocument == null || destinationDocument == null || elementsToCopy == null || transform == null)
                throw new Exceptions.ArgumentNullException(sourceDocument == null ? "sourceDocument" : destinationDocument == null ? "destinationDocument"
                    : elementsToCopy == null ? "elementsToCopy" : "transform");
            var copied = new Dictionary<int, ElementId>();
            var result = new List<ElementId>();
            var turn = Math.Atan2(transform.BasisX.Y, transform.BasisX.X);
            foreach (var id in elementsToCopy)
            {
                var source = sourceDocument.GetElement(id) ?? throw new Exceptions.ArgumentException("The element is not in the source document.");
                var copy = CopyInto(source, destinationDocument, copied);
                if (copy.Location != null || copy is Grid) Move(copy, transform, turn);
                result.Add(copy.Id);
            }
            return result;
        }

        private static Element CopyInto(Element source, Document target, Dictionary<int, ElementId> copied)
        {
            var copy = source.CloneShallow();
            copy.CopyStateFrom(source);
            target.Add(copy);
            copied[source.Id.IntegerValue] = copy.Id;
            if (source.Document == target) return copy;
            copy.LoadTypeId(Counterpart(source.Document, source.GetTypeId(), target, copied));
            if (copy is FamilySymbol fs) fs.FamilyId = Counterpart(source.Document, fs.FamilyId, target, copied);
            foreach (var p in copy.Params.Items.Where(p => p.StorageType == StorageType.ElementId && !p.IsReadOnly).ToList())
                p.Load(Counterpart(source.Document, p.AsElementId(), target, copied));
            return copy;
        }

        /// <summary>The target's element for a source element that a copy refers to.</summary>
        private static ElementId Counterpart(Document source, ElementId id, Document target, Dictionary<int, ElementId> copied)
        {
            if (id == null || id.IntegerValue < 0) return id;
            if (copied.TryGetValue(id.IntegerValue, out var done)) return done;
            var e = source.GetElement(id);
            if (e == null) return ElementId.InvalidElementId;
            var same = target.Elements.Values.FirstOrDefault(x => x.GetType() == e.GetType() && x.Name == e.Name);
            return same != null ? same.Id : CopyInto(e, target, copied).Id;
        }
    }

    /// <summary>A model curve that is an arc.</summary>
    public partial class ModelArc : ModelCurve { internal ModelArc(Curve curve, SketchPlane plane) : base(curve, plane) { } }
}
