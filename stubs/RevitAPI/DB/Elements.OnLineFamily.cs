// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 039 OnLineFamily calls: an element's parameters as a map walked with an iterator, the group a parameter is
// shown under, and loading a family file with load options.
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public abstract partial class Definition
    {
        /// <summary>The group the parameter is shown under: a family parameter's the group it was added to; other
        /// parameters of the stand-in carry none (INVALID, shown as "Other" by the host).</summary>
        public BuiltInParameterGroup ParameterGroup { get; internal set; } = BuiltInParameterGroup.INVALID;
    }

    public partial class Element
    {
        /// <summary>The element's parameters keyed by name (the first of a name), in the order they were added. Built-in
        /// parameters carry their API names here, not the names a user sees, so they are not keyed by name.</summary>
        public ParameterMap ParametersMap
        {
            get
            {
                var map = new ParameterMap();
                foreach (var p in Params.Items)
                    if (p.BuiltIn == BuiltInParameter.INVALID && !map.Contains(p.Definition.Name)) map.Items.Add(new KeyValuePair<string, Parameter>(p.Definition.Name, p));
                return map;
            }
        }
    }

    public partial class ParameterMap : IEnumerable
    {
        internal readonly List<KeyValuePair<string, Parameter>> Items = new List<KeyValuePair<string, Parameter>>();
        public bool Contains(string key) => Items.Any(kv => kv.Key == key);
        public ParameterMapIterator ForwardIterator() => new ParameterMapIterator(Items);
        public IEnumerator GetEnumerator() => Items.Select(kv => kv.Value).GetEnumerator();
    }

    /// <summary>Walks a parameter map: MoveNext first, then Current is the parameter.</summary>
    public partial class ParameterMapIterator : IEnumerator
    {
        private readonly List<KeyValuePair<string, Parameter>> _items;
        private int _at = -1;
        internal ParameterMapIterator(List<KeyValuePair<string, Parameter>> items) { _items = items; }
        public bool MoveNext() => ++_at < _items.Count;
        public void Reset() => _at = -1;
        public object Current => _at >= 0 && _at < _items.Count ? _items[_at].Value : null;
    }

    public partial class Document
    {
        /// <summary>Loads the family that a family file defines (as <see cref="LoadFamily(string, out Family)"/>). When a
        /// family of the file's name is already in the document, the options are asked (OnFamilyFound, with whether an
        /// instance uses it); on yes its types take the file's types (their parameter values only when the options
        /// say so, new types are added) and True is given with that family; on no, False. Needs an open transaction.</summary>
        public bool LoadFamily(string filename, IFamilyLoadOptions familyLoadOptions, out Family family)
        {
            var name = Path.GetFileNameWithoutExtension(filename);
            var existing = Elements.Values.OfType<Family>().FirstOrDefault(f => f.Name == name);
            if (existing == null) return LoadFamily(filename, out family);
            family = null;
            if (OpenTransaction == null)
                throw new Exceptions.ModificationOutsideTransactionException("Attempt to modify the model outside of transaction.");
            var inUse = Elements.Values.OfType<FamilyInstance>().Any(i => i.Symbol?.FamilyId == existing.Id);
            if (familyLoadOptions == null || !familyLoadOptions.OnFamilyFound(inUse, out var overwrite)) return false;
            var source = new Document(Application, filename);
            ModelFile.Read(source, filename);
            var fam = source.Elements.Values.OfType<Family>().FirstOrDefault()
                      ?? throw new Exceptions.InvalidOperationException("The file defines no family: " + filename);
            var symbols = Elements.Values.OfType<FamilySymbol>().Where(s => s.FamilyId == existing.Id).ToList();
            foreach (var sym in source.Elements.Values.OfType<FamilySymbol>().Where(s => s.FamilyId == fam.Id).ToList())
            {
                var mine = symbols.FirstOrDefault(s => s.Name == sym.Name);
                if (mine == null)
                {
                    var s = (FamilySymbol)sym.CloneShallow();
                    s.CopyStateFrom(sym);
                    s.FamilyId = existing.Id;
                    Add(s);
                }
                else if (overwrite)
                    foreach (var p in sym.Params.Items.Where(p => !p.IsReadOnly))
                    {
                        var q = p.BuiltIn != BuiltInParameter.INVALID ? mine.Params.Find(p.BuiltIn) : mine.Params.Find(p.Definition.Name);
                        if (q == null)
                        {
                            var added = mine.Params.Add(new Parameter(mine, p.Definition.Name, p.BuiltIn, p.StorageType, p.Definition.ParameterType, p.Value));
                            Journal(() => mine.Params.Items.Remove(added));
                        }
                        else if (q.StorageType == p.StorageType && !q.IsReadOnly) { Journal(Restore(q)); q.Load(p.Value); }
                    }
            }
            family = existing;
            return true;
        }

        private static System.Action Restore(Parameter p) { var old = p.Value; return () => p.Load(old); }
    }
}
