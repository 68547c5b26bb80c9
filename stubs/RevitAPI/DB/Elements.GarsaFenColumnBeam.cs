// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 015 GarsaFen's column and beam-data jobs call: turning an element's location, the void cuts of a family
// instance, the host's version name, and letting a document go.
using System;
using System.Collections.Generic;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.DB
{
    public abstract partial class Location
    {
        /// <summary>Turns the owner element by the angle (radians) about the axis; False when it has no document.</summary>
        public bool Rotate(Line axis, double angle)
        {
            if (Owner?.Document == null) return false;
            ElementTransformUtils.RotateElement(Owner.Document, Owner.Id, axis, angle);
            return true;
        }
    }

    /// <summary>The void cuts that family instances make in other elements, kept per document.</summary>
    public static class InstanceVoidCutUtils
    {
        private static readonly Dictionary<Document, HashSet<Tuple<int, int>>> Cuts = new Dictionary<Document, HashSet<Tuple<int, int>>>();

        /// <summary>Lets the instance's voids cut the element (once per pair).</summary>
        public static void AddInstanceVoidCut(Document document, Element element, Element cuttingInstance)
        {
            if (document == null || element == null || cuttingInstance == null) throw new Exceptions.ArgumentNullException("element");
            if (!Cuts.TryGetValue(document, out var set)) Cuts[document] = set = new HashSet<Tuple<int, int>>();
            var pair = Tuple.Create(element.Id.IntegerValue, cuttingInstance.Id.IntegerValue);
            if (set.Add(pair)) document.Journal(() => set.Remove(pair));
        }
    }

    /// <summary>A document holds nothing outside managed memory here, so letting it go frees nothing.</summary>
    public partial class Document : IDisposable
    {
        public void Dispose() { }
    }
}

namespace Autodesk.Revit.ApplicationServices
{
    public partial class Application
    {
        /// <summary>The host's name with its version, e.g. "Autodesk Revit 2019".</summary>
        public string VersionName => "Autodesk Revit " + VersionNumber;
    }
}
