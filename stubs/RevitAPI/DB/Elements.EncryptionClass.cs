// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 054 EncryptionClass calls: command attributes and element sets; editing a family in a family document and
// loading it back; dimensions, dimension types, parameter elements, extrusions and section views; hiding elements
// in a view; the family manager's parameters; shared-parameter definitions; categories and category sets.
//
// A family document: Document.EditFamily gives a copy of the family's definition as a document of its own (a
// family read from a model file starts with one dimension type, "Linear"); changes made there reach the project
// when the family document is loaded back with LoadFamily. The project keeps the definition in memory (a model
// file written with Save holds the family and its types, not its definition).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.Attributes
{
    public enum TransactionMode { Automatic = 0, Manual = 1, ReadOnly = 2 }
    public enum RegenerationOption { Automatic = 0, Manual = 1 }
    public enum JournalingMode { UsingCommandData = 0, NoCommandData = 1 }

    [AttributeUsage(AttributeTargets.Class)]
    public partial class TransactionAttribute : Attribute
    {
        public TransactionAttribute(TransactionMode mode) { Mode = mode; }
        public TransactionMode Mode { get; }
    }

    [AttributeUsage(AttributeTargets.Class)]
    public partial class RegenerationAttribute : Attribute
    {
        public RegenerationAttribute(RegenerationOption option) { Option = option; }
        public RegenerationOption Option { get; }
    }

    [AttributeUsage(AttributeTargets.Class)]
    public partial class JournalingAttribute : Attribute
    {
        public JournalingAttribute(JournalingMode mode) { Mode = mode; }
        public JournalingMode Mode { get; }
    }
}

namespace Autodesk.Revit.Exceptions
{
    /// <summary>The user cancelled a pick.</summary>
    public partial class OperationCanceledException : ApplicationException
    {
        public OperationCanceledException(string message) : base(message) { }
    }
}

namespace Autodesk.Revit.DB
{
    /// <summary>A set of elements (what a command is handed, or gives back to highlight).</summary>
    public partial class ElementSet : IEnumerable
    {
        internal readonly List<Element> Items = new List<Element>();
        public ElementSet() { }
        public bool Insert(Element element) { if (Items.Contains(element)) return false; Items.Add(element); return true; }
        public int Size => Items.Count;
        public bool IsEmpty => Items.Count == 0;
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    public partial class Element
    {
        /// <summary>False once the element has left its document (deleted, or its document closed).</summary>
        public bool IsValidObject => Document != null && !Document.Closed;

        /// <summary>The element's parameters of that name (built-in ones by their own name too).</summary>
        public IList<Parameter> GetParameters(string name) => Params.Items.Where(p => p.Definition.Name == name).ToList();
    }

    public partial class FilteredElementCollector
    {
        public FilteredElementCollector WhereElementIsNotElementType() => Where(e => !(e is ElementType));
    }

    // ---------------------------------------------------------------- family documents
    public partial class Family
    {
        /// <summary>The family's definition (a family document) as last loaded; null until a family document
        /// of it is loaded back.</summary>
        internal Document Definition;

        /// <summary>The stand-in's families are all loadable families, which can be edited.</summary>
        public bool IsEditable => true;
    }

    public partial class Document
    {
        /// <summary>For a family document: the name of the family it defines.</summary>
        internal string FamilyName;
        internal bool Closed;
        internal FamilyManager Manager;

        /// <summary>The family manager of a family document; null for a project.</summary>
        public FamilyManager FamilyManager => FamilyName == null ? null : Manager ?? (Manager = new FamilyManager(this));

        /// <summary>A family document holding a copy of the family's definition. Not while a transaction is open.</summary>
        public Document EditFamily(Family loadedFamily)
        {
            if (loadedFamily == null || loadedFamily.Document != this) throw new Exceptions.ArgumentException("The family is not a family of this document.");
            if (OpenTransaction != null) throw new Exceptions.InvalidOperationException("A family cannot be edited while a transaction is open.");
            var famDoc = new Document(Application, loadedFamily.Name + ".rfa") { FamilyName = loadedFamily.Name };
            if (loadedFamily.Definition != null) { famDoc.CopyElementsFrom(loadedFamily.Definition); famDoc.TakeTypesFrom(loadedFamily); }
            else
            {
                var dimensionType = new DimensionType();
                dimensionType.LoadName("Linear");
                famDoc.Place(dimensionType, famDoc.NextId);
            }
            return famDoc;
        }

        /// <summary>Loads this family document into <paramref name="targetDocument"/>: a family of the same name
        /// takes this definition when the options allow it (OnFamilyFound), else a new family is made. Not while a
        /// transaction is open in the target. Gives the family in the target.</summary>
        public Family LoadFamily(Document targetDocument, IFamilyLoadOptions familyLoadOptions)
        {
            if (FamilyName == null) throw new Exceptions.InvalidOperationException("Only a family document can be loaded into a document.");
            if (targetDocument == null) throw new Exceptions.ArgumentNullException(nameof(targetDocument));
            if (targetDocument.OpenTransaction != null) throw new Exceptions.InvalidOperationException("The document has an open transaction.");
            var definition = new Document(Application, PathName) { FamilyName = FamilyName };
            definition.CopyElementsFrom(this);
            var family = targetDocument.Elements.Values.OfType<Family>().FirstOrDefault(f => f.Name == FamilyName);
            if (family != null)
            {
                var inUse = targetDocument.Elements.Values.OfType<FamilyInstance>().Any(i => i.Symbol?.FamilyId == family.Id);
                if (familyLoadOptions == null || !familyLoadOptions.OnFamilyFound(inUse, out _)) return family;
                family.Definition = definition;
                // the family's types that the project lacks come in with it
                var known = targetDocument.Elements.Values.OfType<FamilySymbol>().Where(p => p.FamilyId == family.Id).Select(p => p.Name).ToList();
                foreach (var t in Elements.Values.OfType<FamilySymbol>().Where(t => !known.Contains(t.Name)).ToList())
                {
                    var s = (FamilySymbol)t.CloneShallow();
                    s.CopyStateFrom(t);
                    s.FamilyId = family.Id;
                    targetDocument.Place(s, targetDocument.NextId);
                }
            }
            else
            {
                var category = Elements.Values.OfType<Family>().FirstOrDefault()?.FamilyCategory?.BuiltIn ?? BuiltInCategory.OST_GenericModel;
                family = new Family(category) { Definition = definition };
                family.LoadName(FamilyName);
                targetDocument.Place(family, targetDocument.NextId);
                targetDocument.AddLoadedTypes(family, this);
            }
            targetDocument.IsModified = true;
            targetDocument.FamilyLoaded(family);
            return family;
        }

        /// <summary>Closes the document; a project opened from a file is saved first when asked and changed.</summary>
        public bool Close(bool saveModified)
        {
            if (OpenTransaction != null) throw new Exceptions.InvalidOperationException("The document has an open transaction.");
            if (saveModified && IsModified && FamilyName == null && !string.IsNullOrEmpty(PathName)) Save();
            Closed = true;
            Application.Closed(this);
            return true;
        }

        /// <summary>Copies of the other document's elements, under the same ids.</summary>
        private void CopyElementsFrom(Document source)
        {
            foreach (var e in source.Elements.Values)
            {
                var copy = e.CloneShallow();
                copy.CopyStateFrom(e);
                if (e is View v && copy is View cv) cv.HiddenElements = new HashSet<int>(v.HiddenElements);
                Place(copy, e.Id.IntegerValue);
            }
            foreach (var fp in source.FamilyManager?.List ?? new List<FamilyParameter>())
                FamilyManager.List.Add(new FamilyParameter { Definition = fp.Definition, IsInstance = fp.IsInstance, IsLocked = fp.IsLocked });
        }

        public Settings Settings { get; } = new Settings();
    }

    public partial class Settings
    {
        internal Settings() { }
        public Categories Categories { get; } = new Categories();
    }

    public partial class Categories
    {
        internal Categories() { }
        public Category get_Item(BuiltInCategory categoryId) => Category.Of(categoryId);
    }

    public partial class CategorySet : IEnumerable
    {
        internal readonly List<Category> Items = new List<Category>();
        public CategorySet() { }
        public bool Insert(Category item) { if (item == null || Items.Contains(item)) return false; Items.Add(item); return true; }
        public int Size => Items.Count;
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    /// <summary>Binds a parameter to instances of the categories.</summary>
    public partial class InstanceBinding
    {
        public InstanceBinding(CategorySet categories) { Categories = categories; }
        public CategorySet Categories { get; }
    }

    // ---------------------------------------------------------------- dimensions and other family content
    public enum DimensionShape { Unknown = -1, Linear = 0, Angular = 1, Radial = 2, ArcLength = 3, SpotElevation = 4, SpotCoordinate = 5, Diameter = 6 }

    /// <summary>A dimension in a view; its label parameter ("标签") names the family parameter it drives.</summary>
    public partial class Dimension : Element
    {
        internal Dimension(DimensionShape shape) : base(BuiltInCategory.OST_Dimensions) { DimensionShape = shape; }
        public DimensionShape DimensionShape { get; }
    }

    /// <summary>A parameter of the document, as an element.</summary>
    public partial class ParameterElement : Element
    {
        internal ParameterElement() : base(BuiltInCategory.INVALID) { }
    }

    /// <summary>A solid swept from a sketch in a family.</summary>
    public partial class Extrusion : Element
    {
        internal Extrusion() : base(BuiltInCategory.OST_GenericModel) { }
    }

    public partial class ViewSection : View { }

    public partial class View
    {
        internal HashSet<int> HiddenElements = new HashSet<int>();

        /// <summary>Hides the elements in this view (inside a transaction).</summary>
        public void HideElements(ICollection<ElementId> elementIdSet) => SetHidden(elementIdSet, true);
        public void UnhideElements(ICollection<ElementId> elementIdSet) => SetHidden(elementIdSet, false);

        private void SetHidden(ICollection<ElementId> ids, bool hide)
        {
            if (ids == null || ids.Count == 0) throw new Exceptions.ArgumentException("No elements are given.");
            var before = new HashSet<int>(HiddenElements);
            Document.Journal(() => HiddenElements = before);
            foreach (var id in ids)
                if (hide) HiddenElements.Add(id.IntegerValue); else HiddenElements.Remove(id.IntegerValue);
        }
    }

    // ---------------------------------------------------------------- family parameters
    public enum BuiltInParameterGroup { INVALID = -1, PG_IDENTITY_DATA, PG_ADSK_MODEL_PROPERTIES, PG_ELECTRICAL_CIRCUITING,  // the others: 052
        PG_GEOMETRY = -5000101,  // 036: SubstructureForm reads its families' size parameters by -5000101 where RoadCommonClass names PG_GEOMETRY
        PG_CONSTRUCTION = -5904101,  // 041
        PG_DATA = -5901301,  // 013
        PG_ANALYSIS_RESULTS = -5000100 }  // 015

    public partial class FamilyParameter
    {
        public Definition Definition { get; internal set; }
        public bool IsInstance { get; internal set; }
        internal bool IsLocked;
    }

    public partial class FamilyParameterSet : IEnumerable
    {
        internal readonly List<FamilyParameter> Items = new List<FamilyParameter>();
        public int Size => Items.Count;
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    /// <summary>The parameters of a family document, and which element parameters they drive.</summary>
    public partial class FamilyManager
    {
        private readonly Document _doc;
        internal readonly List<FamilyParameter> List = new List<FamilyParameter>();
        internal readonly Dictionary<Parameter, FamilyParameter> Associations = new Dictionary<Parameter, FamilyParameter>();
        internal FamilyManager(Document doc) { _doc = doc; }

        public FamilyParameterSet Parameters { get { var s = new FamilyParameterSet(); s.Items.AddRange(List); return s; } }
        public FamilyParameter get_Parameter(string name) => List.FirstOrDefault(p => p.Definition.Name == name);

        /// <summary>Adds a family parameter from a shared definition (inside a transaction).</summary>
        public FamilyParameter AddParameter(ExternalDefinition familyDefinition, BuiltInParameterGroup parameterGroup, bool isInstance)
        {
            if (familyDefinition == null) throw new Exceptions.ArgumentNullException(nameof(familyDefinition));
            if (get_Parameter(familyDefinition.Name) != null) throw new Exceptions.InvalidOperationException("The family already has the parameter " + familyDefinition.Name + ".");
            var p = new FamilyParameter { Definition = familyDefinition, IsInstance = isInstance };
            _doc.Journal(() => List.Remove(p));
            List.Add(p);
            return p;
        }

        public void SetParameterLocked(FamilyParameter familyParameter, bool locked)
        {
            if (familyParameter == null) throw new Exceptions.ArgumentNullException(nameof(familyParameter));
            var was = familyParameter.IsLocked;
            _doc.Journal(() => familyParameter.IsLocked = was);
            familyParameter.IsLocked = locked;
        }

        /// <summary>Lets the family parameter drive the element's parameter; null ends that.</summary>
        public void AssociateElementParameterToFamilyParameter(Parameter elementParameter, FamilyParameter familyParameter)
        {
            if (elementParameter == null) throw new Exceptions.ArgumentNullException(nameof(elementParameter));
            Associations.TryGetValue(elementParameter, out var old);
            _doc.Journal(() => { if (old == null) Associations.Remove(elementParameter); else Associations[elementParameter] = old; });
            if (familyParameter == null) Associations.Remove(elementParameter); else Associations[elementParameter] = familyParameter;
        }
    }

    // ---------------------------------------------------------------- shared parameters
    public partial class ExternalDefinitionCreationOptions
    {
        public ExternalDefinitionCreationOptions(string name, ParameterType type) { Name = name; Type = type; }
        public string Name { get; set; }
        public ParameterType Type { get; set; }
        public bool Visible { get; set; } = true;
        public bool UserModifiable { get; set; } = true;
    }

    /// <summary>A parameter definition of a shared parameter file.</summary>
    public partial class ExternalDefinition : Definition
    {
        internal ExternalDefinition(ExternalDefinitionCreationOptions options)
        { Name = options.Name; ParameterType = options.Type; Visible = options.Visible; UserModifiable = options.UserModifiable; if (options.GUID != Guid.Empty) GUID = options.GUID; }
        public Guid GUID { get; } = Guid.NewGuid();
        public bool Visible { get; }
        public bool UserModifiable { get; }
    }

    /// <summary>A shared parameter file: groups of definitions.</summary>
    public partial class DefinitionFile
    {
        internal DefinitionFile() { }
        public DefinitionGroups Groups { get; } = new DefinitionGroups();
    }

    public partial class DefinitionGroups : IEnumerable
    {
        internal readonly List<DefinitionGroup> Items = new List<DefinitionGroup>();
        public DefinitionGroup get_Item(string name) => Items.FirstOrDefault(g => g.Name == name);
        public DefinitionGroup Create(string name)
        {
            if (get_Item(name) != null) throw new Exceptions.ArgumentException("The group " + name + " already exists.");
            var g = new DefinitionGroup(name);
            Items.Add(g);
            return g;
        }
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    public partial class DefinitionGroup
    {
        internal DefinitionGroup(string name) { Name = name; }
        public string Name { get; }
        public Definitions Definitions { get; } = new Definitions();
    }

    public partial class Definitions : IEnumerable
    {
        internal readonly List<Definition> Items = new List<Definition>();
        public Definition this[string name] => Items.FirstOrDefault(d => d.Name == name);
        public Definition Create(ExternalDefinitionCreationOptions options)
        {
            if (options == null || string.IsNullOrEmpty(options.Name) || this[options.Name] != null)
                throw new Exceptions.ArgumentException("The definition's name is empty or already used.");
            var d = new ExternalDefinition(options);
            Items.Add(d);
            return d;
        }
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }
}

namespace Autodesk.Revit.ApplicationServices
{
    public partial class Application
    {
        /// <summary>The shared parameter file that SharedParametersFilename names (Parameters.SharedParameterFile.cs); null without one.</summary>
        public DB.DefinitionFile OpenSharedParameterFile() => DB.DefinitionFile.Open(SharedParametersFilename);

        internal void Closed(DB.Document doc)
        {
            Documents.Remove(doc);
            lock (Open) Open.Remove(doc);
        }
    }
}

namespace Autodesk.Revit.Creation
{
    public partial class Application
    {
        public DB.CategorySet NewCategorySet() => new DB.CategorySet();
        public DB.InstanceBinding NewInstanceBinding(DB.CategorySet categorySet) => new DB.InstanceBinding(categorySet);
    }
}
