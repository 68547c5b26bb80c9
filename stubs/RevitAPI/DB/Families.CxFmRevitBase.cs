// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 030's CreateDetailElement calls to make a family of its own (a column or footing of any outline): a new family
// document from a family template (a model file, as the host's .rft, whose Family element is the family being
// made: its name and category), an extrusion of curve loops on a sketch plane, the family's types and length
// parameters (the types are the owner family's symbols), and saving the family document as a family file, which
// Document.LoadFamily(filename, out family) reads. The extrusion is kept in the family document only; instances'
// bodies are not made from it (see Families.cs).
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.ApplicationServices
{
    public partial class Application
    {
        /// <summary>A new family document from a family template.</summary>
        public DB.Document NewFamilyDocument(string templateFileName)
        {
            if (string.IsNullOrEmpty(templateFileName) || !File.Exists(templateFileName))
                throw new Exceptions.ArgumentException("The family template does not exist: " + templateFileName);
            var doc = new DB.Document(this, "") { FamilyName = Path.GetFileNameWithoutExtension(templateFileName) };
            DB.ModelFile.Read(doc, templateFileName);
            if (doc.OwnerFamily == null)
            {
                var owner = new Family(BuiltInCategory.OST_GenericModel);
                owner.LoadName(doc.FamilyName);
                doc.Place(owner, doc.NextId);
            }
            return doc;
        }
    }
}

namespace Autodesk.Revit.DB
{
    public partial class CurveArrArray : IEnumerable
    {
        internal readonly List<CurveArray> Items = new List<CurveArray>();
        public CurveArrArray() { }
        public void Append(CurveArray curves) => Items.Add(curves);
        public int Size => Items.Count;
        public bool IsEmpty => Items.Count == 0;
        public CurveArray this[int index] => Items[index];
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    /// <summary>A plane that sketches (extrusion profiles) are drawn on.</summary>
    public partial class SketchPlane : Element
    {
        internal SketchPlane(Plane plane) : base(BuiltInCategory.INVALID) { Plane = plane; }
        internal Plane Plane { get; private set; }
        public Plane GetPlane() => Plane;

        public static SketchPlane Create(Document document, Plane plane)
        {
            if (document == null || plane == null) throw new Exceptions.ArgumentNullException(document == null ? nameof(document) : nameof(plane));
            return document.Add(new SketchPlane(plane));
        }
    }

    public partial class Extrusion
    {
        internal CurveArrArray Profile;
        internal SketchPlane Sketch;
        internal double End;
        internal bool IsSolid;
    }

    public partial class FamilyType
    {
        internal FamilyType(FamilySymbol symbol) { Symbol = symbol; }
        internal readonly FamilySymbol Symbol;
        public string Name => Symbol.Name;
    }

    public partial class FamilyManager
    {
        internal readonly List<FamilyType> TypeList = new List<FamilyType>();

        /// <summary>The type being edited: the one made last.</summary>
        public FamilyType CurrentType => TypeList.LastOrDefault();

        /// <summary>A new type of the family, which becomes the current type (inside a transaction).</summary>
        public FamilyType NewType(string typeName)
        {
            if (string.IsNullOrEmpty(typeName)) throw new Exceptions.ArgumentException("The type name is empty.");
            if (TypeList.Any(t => t.Name == typeName)) throw new Exceptions.ArgumentException("The family already has a type named " + typeName + ".");
            var symbol = new FamilySymbol(_doc.OwnerFamily);
            symbol.LoadName(typeName);
            foreach (var p in List) symbol.AddParameter(p.Definition.Name, StorageType.Double, p.Definition.ParameterType, 0.0);
            _doc.Add(symbol);
            var type = new FamilyType(symbol);
            _doc.Journal(() => TypeList.Remove(type));
            TypeList.Add(type);
            return type;
        }

        /// <summary>A family parameter of its own (not shared) holding a number of the kind given, 0 in every type
        /// (inside a transaction).</summary>
        public FamilyParameter AddParameter(string parameterName, BuiltInParameterGroup parameterGroup, ParameterType parameterType, bool isInstance)
        {
            if (string.IsNullOrEmpty(parameterName)) throw new Exceptions.ArgumentException("The parameter name is empty.");
            if (get_Parameter(parameterName) != null) throw new Exceptions.InvalidOperationException("The family already has the parameter " + parameterName + ".");
            var p = new FamilyParameter { Definition = new InternalDefinition { Name = parameterName, ParameterType = parameterType, ParameterGroup = parameterGroup }, IsInstance = isInstance };
            _doc.Journal(() => List.Remove(p));
            List.Add(p);
            foreach (var t in TypeList) t.Symbol.AddParameter(parameterName, StorageType.Double, parameterType, 0.0);
            return p;
        }

        /// <summary>The parameter's value in the current type (inside a transaction).</summary>
        public void Set(FamilyParameter familyParameter, double value)
        {
            if (familyParameter == null) throw new Exceptions.ArgumentNullException(nameof(familyParameter));
            var type = CurrentType ?? throw new Exceptions.InvalidOperationException("The family has no type.");
            type.Symbol.LookupParameter(familyParameter.Definition.Name).Set(value);
        }
    }

    public partial class SaveAsOptions
    {
        public SaveAsOptions() { }
        public bool OverwriteExistingFile { get; set; }
    }

    public partial class Document
    {
        /// <summary>In a family document: the family it defines; null in a project.</summary>
        public Family OwnerFamily => FamilyName == null ? null : Elements.Values.OfType<Family>().FirstOrDefault();

        /// <summary>In a family document: what makes the family's elements.</summary>
        public Creation.FamilyItemFactory FamilyCreate => FamilyName == null ? null : new Creation.FamilyItemFactory(this);

        /// <summary>Saves under a new name; an existing file is replaced only when the options allow it.</summary>
        public void SaveAs(string filepath, SaveAsOptions options)
        {
            if (File.Exists(filepath) && !(options?.OverwriteExistingFile ?? false))
                throw new Exceptions.InvalidOperationException("The file already exists: " + filepath);
            SaveAs(filepath);
        }
    }
}

namespace Autodesk.Revit.Creation
{
    /// <summary>famDoc.FamilyCreate: adds elements to a family document (inside a transaction).</summary>
    public partial class FamilyItemFactory
    {
        private readonly DB.Document _doc;
        internal FamilyItemFactory(DB.Document doc) { _doc = doc; }

        /// <summary>A solid (or void) extruded from the closed loops on the sketch plane to <paramref name="end"/> along
        /// the plane's normal.</summary>
        public Extrusion NewExtrusion(bool isSolid, CurveArrArray profile, SketchPlane sketchPlane, double end)
        {
            if (profile == null || sketchPlane == null) throw new Exceptions.ArgumentNullException(profile == null ? nameof(profile) : nameof(sketchPlane));
            if (profile.IsEmpty || profile.Items.Any(a => a.Size == 0)) throw new Exceptions.ArgumentException("The profile is empty.");
            if (end == 0) throw new Exceptions.ArgumentException("The extrusion has no depth.");
            return _doc.Add(new Extrusion { Profile = profile, Sketch = sketchPlane, End = end, IsSolid = isSolid });
        }
    }
}
